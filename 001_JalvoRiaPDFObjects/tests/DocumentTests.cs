/*
 * Checks PDFDocument end to end: each test saves a document to a temporary file, then inspects the
 * bytes with regular expressions or reads them back with PdfPig. Together they cover object
 * numbering and the xref table, page sizes from the page tree or a page, and information strings
 * and their encoding. They also cover how images and patterns are shared and placed.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using JalvoRia.PDF;
using JalvoRia.PDF.Objects;
using UglyToad.PdfPig;
using Xunit;

// Mono was seen to fail loading the PDF reader when two tests first use it at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class DocumentTests
{
	internal static string Save(PDFDocument doc)
	{
		string path = Path.GetTempFileName();
		doc.Save(path);
		return path;
	}

	internal static string Raw(string path)
	{
		// Latin-1 maps each byte to one character, so string indexes equal the xref's byte
		// offsets.
		return Encoding.GetEncoding("ISO-8859-1").GetString(File.ReadAllBytes(path));
	}

	[Fact]
	public void SavedFileHasItsObjectsInTheXrefAndPagesWithInheritedAndOwnSizes()
	{
		PDFDocument doc = new PDFDocument();
		PageObject first = doc.Pages.CreatePage();
		PageObject second = doc.Pages.CreatePage();
		doc.Pages.PaperSize = new SizeF(612, 792);
		second.PaperSize = new SizeF(842, 595);
		Assert.Equal(2, doc.Pages.Count);
		Assert.Same(second, doc.Pages[1]);
		// The first page has no size of its own and takes the page tree's, set after it was
		// created.
		Assert.Equal(new SizeF(612, 792), first.PaperSize);

		string raw = Raw(Save(doc));
		Assert.StartsWith("%PDF-1.4\n", raw);
		int xref = int.Parse(Regex.Match(raw, @"startxref\n(\d+)\n%%EOF\n$").Groups[1].Value);
		// Pages, catalog and information are objects 1 to 3 and the pages 4 and 5, so the xref has
		// 6 entries with the free one.
		Assert.StartsWith("xref\n0 6\n0000000000 65535 f \n", raw.Substring(xref));
		MatchCollection offsets = Regex.Matches(raw.Substring(xref), @"(\d{10}) 00000 n ");
		Assert.Equal(5, offsets.Count);
		for (int i = 0; i < offsets.Count; i++)
		{
			Assert.StartsWith((i + 1) + " 0 obj\n", raw.Substring(int.Parse(offsets[i].Groups[1].Value)));
		}
		Assert.Matches(@"trailer\n<< /Size 6 /Root 2 0 R /Info 3 0 R >>", raw);
		Assert.Contains("<< /Type /Pages /Count 2 /Kids [4 0 R 5 0 R ] /MediaBox [0 0 612 792 ]", raw);
		Assert.Contains("/Parent 1 0 R", raw);

		using (PdfDocument pdf = PdfDocument.Open(File.ReadAllBytes(Save(new PDFDocument()))))
		{
			// A document with no pages must still open.
			Assert.Equal(0, pdf.NumberOfPages);
		}
	}

	[Fact]
	public void PagesReadBackWithTheirSizesAndInformation()
	{
		PDFDocument doc = new PDFDocument(1.5f, false);
		doc.Pages.CreatePage();
		doc.Pages.CreatePage().PaperSize = new SizeF(842, 595);
		doc.Info.Title = "配賦結果 (2)";
		doc.Info.Author = "Sample (1) \\";
		doc.Info.Subject = "removed";
		doc.Info.Subject = null;
		Assert.Equal("配賦結果 (2)", doc.Info.Title);
		Assert.Equal("Sample (1) \\", doc.Info.Author);
		// Setting null clears the entry: it reads back as "" here and is absent for PdfPig.
		Assert.Equal("", doc.Info.Subject);
		Assert.InRange(doc.Info.CreationDate, DateTime.Now.AddMinutes(-1), DateTime.Now);

		string path = Save(doc);
		Assert.Matches(@"/CreationDate \(D:\d{14}\)", Raw(path));
		using (PdfDocument pdf = PdfDocument.Open(File.ReadAllBytes(path)))
		{
			Assert.Equal(1.5, (double)pdf.Version);
			Assert.Equal(2, pdf.NumberOfPages);
			// A page without its own size reads as A4 portrait, 595 by 842.
			Assert.Equal(595, pdf.GetPage(1).Width);
			Assert.Equal(842, pdf.GetPage(1).Height);
			Assert.Equal(842, pdf.GetPage(2).Width);
			Assert.Equal("配賦結果 (2)", pdf.Information.Title);
			Assert.Equal("Sample (1) \\", pdf.Information.Author);
			Assert.Null(pdf.Information.Subject);
		}
	}

	[Fact]
	public void ImagesAndPatternsUsedTwiceAreWrittenOnceAndDrawnWhereAsked()
	{
		PDFDocument doc = new PDFDocument();
		Bitmap picture = new Bitmap(2, 1);
		picture.SetPixel(0, 0, Color.Red);
		picture.SetPixel(1, 0, Color.FromArgb(0, 0, 255));
		TextureBrush texture = new TextureBrush(new Bitmap(4, 4));
		for (int i = 0; i < 2; i++)
		{
			JalvoRia.PDF.Drawing.Graphics g = doc.Pages.CreatePage().GetGraphics();
			g.DrawImage(picture, 10, 20, 30, 40);
			g.FillRectangle(texture, 100, 200, 50, 60);
			g.FillRectangle(Brushes.Lime, 0, 0, 10, 10);
		}

		string raw = Raw(Save(doc));
		// Two images, the picture and the texture's bitmap, each written once though both pages
		// use them.
		Assert.Equal(2, Regex.Matches(raw, "/Subtype /Image").Count);
		Assert.Single(Regex.Matches(raw, "/Type /Pattern"));
		// Red and blue pixels become FF 00 00 and 00 00 FF, six bytes.
		Assert.Contains("/Width 2 /Height 1 /ColorSpace /DeviceRGB /BitsPerComponent 8 /Length 6 >>\nstream\n\u00FF\0\0\0\0\u00FF", raw);
		// Top-left coordinates flip against height 842: 20 + 40 gives 782, 200 + 60 gives 582, 0 +
		// 10 gives 832; Lime is 0 1 0.
		Assert.Equal(2, Regex.Matches(raw, @"q 30 0 0 40 10 782 cm /Im1 Do Q\nq /Pattern cs /P1 scn 100 582 50 60 re f Q\nq 0 1 0 rg 0 832 10 10 re f Q").Count);
		Assert.Equal(2, Regex.Matches(raw, @"/XObject << /Im1 \d+ 0 R >> /Pattern << /P1 \d+ 0 R >>").Count);
	}
}
