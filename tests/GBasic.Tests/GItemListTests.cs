/*
 * Tests for GItemList lookup and pattern filtering, GItem ordering and the interleaved 2 of 5
 * barcode bitmap; the barcode test reads the drawn bitmap back as runs of black and white pixels
 * along one row and compares their widths.
 */
using System.Drawing;
using System.Linq;
using GBasic;
using GBasicCS;
using Xunit;

public class GItemListTests
{
    /// <summary>
    /// Each item gets its code plus " label" as third argument, and the first constructor flag
    /// stays false.
    /// </summary>
    static GItemList List(bool sorted, params (string code, string suffix)[] items)
    {
        var l = new GItemList(false, sorted);
        foreach (var (c, s) in items) l.Add(new GItem(c, s, c + " label"));
        return l;
    }

    [Fact]
    public void SearchItem_sorted_uses_binary_search()
    {
        var l = List(true, ("A", "1"), ("B", "1"), ("B", "2"), ("C", null));
        // Index 2 is ("B", "2") in the sorted input; "BB" is absent, and only a negative result is
        // required, not -1.
        Assert.Equal(2, l.SearchItem("B", "2"));
        Assert.True(l.SearchItem("BB", "1") < 0);
    }

    [Fact]
    public void SearchItem_unsorted_returns_first_exact_match_or_minus_one()
    {
        var l = List(false, ("C", "1"), ("A", null), ("A", "1"), ("A", "1"));
        // The duplicate at 3 is skipped because the first exact match wins. A null suffix matches
        // only the null entry at 1, and lowercase "a" finds nothing, so codes compare
        // case-sensitively here.
        Assert.Equal(2, l.SearchItem("A", "1"));
        Assert.Equal(1, l.SearchItem("A", null));
        Assert.Equal(-1, l.SearchItem("a", "1"));
    }

    [Fact]
    public void GetItemsWithCodeLike_is_case_insensitive_and_keeps_order_and_flags()
    {
        var l = new GItemList(true, false);
        foreach (var c in new[] { "SKI12", "bike", "ski3", "SKATE" }) l.Add(new GItem(c, null, c));
        // Read as a Like pattern (? one character, # one digit, * any run), "SKI12" and "ski3"
        // match in either case, "SKATE" fails at # on the T, and "bike" fails at the start.
        var r = l.GetItemsWithCodeLike("sk?#*");
        Assert.Equal(new[] { "SKI12", "ski3" }, r.Select(i => i.Code));
        Assert.True(r.WithCompanyCode);
        Assert.False(r.IsSortedByCodeAndCompanyCode);
    }

    [Fact]
    public void GItem_orders_by_code_then_suffix_ignoring_null_suffix()
    {
        Assert.True(new GItem("A", "2", null).CompareTo(new GItem("B", "1", null)) < 0);
        Assert.True(new GItem("A", "2", null).CompareTo(new GItem("A", "1", null)) > 0);
        Assert.Equal(0, new GItem("A", null, null).CompareTo(new GItem("A", "1", null)));
        // Compared with an object that is not a GItem, the item ranks after it.
        Assert.Equal(1, new GItem("A", "1", null).CompareTo("A"));
    }

    [Fact]
    public void Barcode_pads_odd_data_and_draws_the_interleaved_pattern()
    {
        // "5" is padded to "05": start nnnn, pair (0,5) bars 0=nnwwn spaces 5=wnwnn interleaved, stop wnn.
        using var bmp = Barcode.DrawBarcode2Of5Interleaved("5", 4, 1, 3);
        var widths = new System.Collections.Generic.List<string>();
        int x = 0;
        while (x < bmp.Width)
        {
            // A pixel counts as black when its red channel is under 128; only row 2 is sampled.
            bool black = bmp.GetPixel(x, 2).R < 128;
            int run = 0;
            while (x < bmp.Width && (bmp.GetPixel(x, 2).R < 128) == black) { run++; x++; }
            widths.Add((black ? "B" : "W") + run);
        }
        // Widths: start 4 x 1, then the pair 18 (bars 1,1,3,3,1 interleaved with spaces
        // 3,1,3,1,1), then stop 3+1+1 = 5, so 27 columns; the rest of the bitmap reads as one
        // white run.
        Assert.Equal("B1 W1 B1 W1 B1 W3 B1 W1 B3 W3 B3 W1 B1 W1 B3 W1 B1 W" + (bmp.Width - 27),
            string.Join(" ", widths));
    }
}
