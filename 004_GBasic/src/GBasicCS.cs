using System;
using System.Drawing;

namespace GBasic
{
	[Serializable()]
	public class GItem: IComparable<GBasic.GItem>, IComparable
	{
		public string Code;
		public string Suffix;
		public string Label;
		public GItem()
		{
		}
		public GItem(string Code, string Suffix, string Label)
		{
			this.Code = Code;
			this.Suffix = Suffix;
			this.Label = Label;
		}

		public override string ToString()
		{
			return Label;
		}

		// Label might be in the format "Code - Label", so we had to remove the code part
		public string GetLabelWithoutCode()
		{
			int i;
			// Everything from the first space onward is kept, then trimmed. A label without a
			// space is returned unchanged, and a null Label throws.
			i = Label.IndexOf(' ');
			if (i >= 0)
			{
				return Label.Substring(i).TrimStart();
			}
			else
			{
				return Label;
			}
		}

		// Sort by Code, then by Suffix
		private int Compare(GItem x, GItem y)
		{
			int Result;
			// A null Code on this item throws NullReferenceException.
			Result = x.Code.CompareTo(y.Code);
			if (Result == 0)
			{
				// For backward compatibility with older GBasic (which didn't use Suffix), only use Suffix if it is not Nothing
				if (x.Suffix != null && y.Suffix != null)
					Result = x.Suffix.CompareTo(y.Suffix);
				else
					Result = 0;
			}
			return Result;
		}
		public int CompareTo(object obj)
		{
			if (obj is GItem)
				return this.Compare(this, (GItem)obj);
			else
				return 1;
		}
		public int CompareTo(GItem other)
		{
			return this.Compare(this, other);
		}

	}

	public class GItemList: System.Collections.Generic.List<GItem>
	{
		private bool m_IsSortedByCodeAndCompanyCode;
		public bool WithCompanyCode
		{
			get { return m_WithCompanyCode; }
		}
		public bool IsSortedByCodeAndCompanyCode
		{
			get { return m_IsSortedByCodeAndCompanyCode; }
		}
		private bool m_WithCompanyCode;

		public GItemList(bool WithCompanyCode, bool IsSortedByCodeAndCompanyCode)
		{
			this.m_WithCompanyCode = WithCompanyCode;
			this.m_IsSortedByCodeAndCompanyCode = IsSortedByCodeAndCompanyCode;
		}

		public int SearchItem(string Code, string Suffix)
		{
			if (m_IsSortedByCodeAndCompanyCode)
			{
				// This is only correct when the list is already ordered by Compare. When the item
				// is not found, the result is the negative bitwise complement of the insertion
				// point, not -1.
				return BinarySearch(new GItem(Code, Suffix, null));
			}
			else
			{
				// Without sorting, return the first exact match on both Code and Suffix. A null
				// Suffix matches only a null Suffix.
				foreach(GItem candidate in this)
				{
					if ((candidate.Code == Code) & (candidate.Suffix == Suffix))
					{
						return IndexOf(candidate);
					}
				}
				return -1;
			}
		}

		public GItemList GetItemsWithCodeLike(string pattern)
		{
			// The result keeps the source order, so the sorted flag stays valid for it.
			GItemList Result = new GItemList(WithCompanyCode, IsSortedByCodeAndCompanyCode);
			foreach(GItem Element in this)
			{
				// Text comparison makes the pattern match case-insensitive.
				if (Microsoft.VisualBasic.CompilerServices.LikeOperator.LikeString(Element.Code, pattern, Microsoft.VisualBasic.CompareMethod.Text))
				{ 
					Result.Add(Element);
				}
			}
			return Result;
		}

	}

}

namespace GBasicCS
{
	public static class Barcode
	{
		/// <summary>
		/// Creates a barcode comprised of lines and spaces with various widths to represent
		/// numeric data with the Interleaved 2-of-5 barcode standard.
		/// Requirements: There should be an even number of characters.
		///     The minimum number of charactor for Interleaved 2 of 5 barcode is 2.
		///     Interleaved 2 of 5 barcode will not accept alphabetic characters.
		/// </summary>
		/// <param name="data">The data to encode into the barcode</param>
		/// <param name="height">The height of the barcode</param>
		/// <param name="narrowPixels">The width of one black bar in pixels</param>
		/// <param name="widePixels">The width of a two-block black bar in pixels, should be 2 or 3 times larger than narrowPixels</param>
		/// <returns>Bitmap image of the resulting barcode</returns>
		public static System.Drawing.Bitmap DrawBarcode2Of5Interleaved(string data, int height, int narrowPixels, int widePixels)
		{
			// Pad odd-length data with a leading zero, because digits are encoded in pairs. For
			// example, "123" becomes "0123".
			if (data.Length % 2 != 0)
			{
				data = "0" + data;
			}

			bool[,] charToBarWidths = new bool[,]
				{
					{ false, false, true, true, false }, // 0
					{ true, false, false, false, true }, // 1
					{ false, true, false, false, true }, // 2
					{ true, true, false, false, false }, // 3
					{ false, false, true, false, true }, // 4
					{ true, false, true, false, false }, // 5
					{ false, true, true, false, false }, // 6
					{ false, false, false, true, true }, // 7
					{ true, false, false, true, false }, // 8
					{ false, true, false, true, false }  // 9
				};

			// Create data
			bool[] startCode = new bool[] { false, false, false, false };    // nnnn
			bool[] stopCode = new bool[] { true, false, false };             // wnn	

			// Convert each set of two characters to barcode data
			int pairCount = data.Length / 2;
			// Each digit pair takes ten elements, plus 4 for start and 3 for stop. For example,
			// "1234" gives 4 + 3 + 2*10 = 27 elements.
			bool[] encoding = new bool[startCode.Length + stopCode.Length + (pairCount * 5 * 2)];
			startCode.CopyTo(encoding, 0);
			stopCode.CopyTo(encoding, encoding.Length - stopCode.Length);

			int j = 0;
			int dataIndex = 0;
			int encodingIndex = startCode.Length;
			int firstDigit, secondDigit;
			while (j < pairCount)
			{
				// Subtracting 48 turns '0'..'9' into 0..9. Any other character gives an index
				// outside the table and throws IndexOutOfRangeException.
				firstDigit = data[dataIndex++] - 48;	// Convert to int
				secondDigit = data[dataIndex++] - 48;
				// Interleave the pair: the first digit sets the bar widths and the second sets the
				// space widths.
				for (int i = 0; i < 5; i++)
				{
					encoding[encodingIndex++] = charToBarWidths[firstDigit, i];
					encoding[encodingIndex++] = charToBarWidths[secondDigit, i];
				}
				j += 1;
			}

			// Create bitmap into which the barcode image will be drawn
			Bitmap image = new Bitmap(((3 * narrowPixels + 2 * widePixels) * data.Length) + 2 * narrowPixels + 2 * widePixels + widePixels + 2 * narrowPixels, height, System.Drawing.Imaging.PixelFormat.Format24bppRgb);

			// Create the graphics on which to draw the bars
			Graphics graphics = Graphics.FromImage(image);
			// Clear to white first, since spaces are never drawn.
			graphics.Clear(Color.White);

			// Draw the barcode
			int k = 0;
			int barWidth;
			int x = 0;
			while (k < encoding.Length)
			{
				barWidth = encoding[k] ? widePixels : narrowPixels;
				// Even positions are black bars and odd positions are white spaces, which are left
				// as the background colour.
				if (k % 2 == 0)
					graphics.FillRectangle(Brushes.Black, x, 0, barWidth, height);
				x += barWidth;
				k += 1;
			}
			graphics.Dispose();

			return image;
		}
	}
}

namespace GBasicCS
{
	public enum TraceLevel { Info, Warning, Error, Verbose, Diagnose, KFError }

	/// <summary>The programs and components whose traces are told apart.</summary>
	public enum TraceSourceEnum { GTSKPhoto, GWSDTA, Device, AccessControl }

	/// <summary>
	/// Writes timestamped trace lines of one source through System.Diagnostics.Trace (under Mono, the
	/// environment variable MONO_TRACE_LISTENER=Console.Error shows them).
	/// </summary>
	public class GTrace
	{
		private readonly TraceSourceEnum source;

		public GTrace(TraceSourceEnum source)
		{
			this.source = source;
		}

		public void Print(TraceLevel level, string format, params object[] args)
		{
			Print(level, args == null || args.Length == 0 ? format : string.Format(format, args));
		}

		public void Print(TraceLevel level, string message)
		{
			System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + source + " " + level + ": " + message);
		}
	}
}

namespace GBasicCS
{
	/// <summary>Helpers of the programs' screens.</summary>
	public static class Tool
	{
		/// <summary>Opens the text file in the system's viewer for it (a browser or text viewer).</summary>
		public static void ShowTextFileInBrowser(string path)
		{
			System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(path.Replace('\\', System.IO.Path.DirectorySeparatorChar)) { UseShellExecute = true });
		}
	}
}
