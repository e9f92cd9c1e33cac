// Example of the GBasic library: a GItemList searched and filtered, and a barcode written to a PNG file.
using System;
using GBasic;
using GBasicCS;

static class Program
{
    static void Main(string[] args)
    {
        var list = new GItemList(false, true);
        list.Add(new GItem("ADULT", "1", "ADULT Adult day pass"));
        list.Add(new GItem("CHILD", "1", "CHILD Child day pass"));
        list.Add(new GItem("SKI", "2", "SKI Ski pass"));
        list.Add(new GItem("SKIWEEK", "1", "SKIWEEK Ski week pass"));
        // The list is put in order once all four items are added, before the search and the code
        // filter below run on it.
        list.Sort();

        int i = list.SearchItem("SKI", "2");
        Console.WriteLine("SearchItem(SKI, 2) = " + i + " -> " + list[i].GetLabelWithoutCode());
        foreach (GItem item in list.GetItemsWithCodeLike("ski*"))
            Console.WriteLine("Like ski*: " + item.Code);

        // With no arguments the barcode encodes 1234567 and goes to barcode.png in the working
        // folder; a first argument alone changes only the data.
        string data = args.Length > 0 ? args[0] : "1234567";
        string file = args.Length > 1 ? args[1] : "barcode.png";
        // The using block disposes the bitmap once it is saved.
        using (var bmp = Barcode.DrawBarcode2Of5Interleaved(data, 60, 2, 5))
            bmp.Save(file, System.Drawing.Imaging.ImageFormat.Png);
        Console.WriteLine("Barcode of " + data + " written to " + file);
    }
}
