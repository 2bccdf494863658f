/*
 * Tests the PDF library's font handling from start to finish. Each test builds a PDFDocument,
 * draws or encodes text, and saves it through DocumentTests.Save. It then checks the raw PDF text
 * with regular expressions and reads the text back with PdfPig. Render uses pdftoppm so that
 * embedded, subset and non-embedded output can be compared pixel by pixel. Two tests write
 * font-link registry values before drawing and remove them in finally blocks. One of them also
 * clears the static s_LinkFontNames table by reflection, both before and after, so that the link
 * list is read again.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using JalvoRia.PDF;
using JalvoRia.PDF.Objects;
using UglyToad.PdfPig;
using Xunit;

public class FontTests
{
	/// <summary>
	/// Draws the text in a 24-point font at (10,10) on one new page and returns the saved file's
	/// path; version and embed go straight to the PDFDocument constructor.
	/// </summary>
	private static string DrawText(float version, bool embed, string fontName, string text)
	{
		PDFDocument doc = new PDFDocument(version, embed);
		doc.Pages.CreatePage().GetGraphics().DrawString(text, new Font(fontName, 24), Brushes.Black, 10, 10);
		return DocumentTests.Save(doc);
	}

	private static byte [] Render(string pdf)
	{
		// Writes a grayscale PGM at 36 dpi, using the PDF path as the output prefix so the image
		// lands beside the PDF; Single() needs exactly one matching image, so the document must
		// have one page and no earlier image may share the prefix.
		ProcessStartInfo info = new ProcessStartInfo("pdftoppm", "-gray -r 36 \"" + pdf + "\" \"" + pdf + "\"");
		info.UseShellExecute = false;
		Process.Start(info).WaitForExit();
		return File.ReadAllBytes(Directory.GetFiles(Path.GetDirectoryName(pdf), Path.GetFileName(pdf) + "*.pgm").Single());
	}

	[Fact]
	public void StandardFontIsWinAnsiTrueTypeWithWidthsAndEscapedText()
	{
		PDFDocument doc = new PDFDocument(1.4f, false);
		ResourcesObject res = doc.Pages.CreatePage().Resource;
		FontObject arial = res.ResourceManager.GetFontObject("Arial");
		int width;
		// Parentheses and the backslash are escaped as PDF literal strings require, and the
		// advance width is returned through width.
		Assert.Equal("/F1 1 Tf (a\\(b\\)\\\\)Tj ", arial.SetUseText("a(b)\\", res, out width));

		string raw = DocumentTests.Raw(DocumentTests.Save(doc));
		// FirstChar 40 is '(' and LastChar 98 is 'b', the lowest and highest codes used, so Widths
		// holds 98 - 40 + 1 = 59 entries, indexed by code minus 40.
		Match font = Regex.Match(raw, @"/Subtype /TrueType /Name /F1 /BaseFont /LiberationSans /Encoding /WinAnsiEncoding /FontDescriptor << /Type /FontDescriptor .*? >> /FirstChar 40 /LastChar 98 /Widths \[([\d ]+)\]");
		Assert.True(font.Success);
		int [] widths = font.Groups[1].Value.Trim().Split(' ').Select(int.Parse).ToArray();
		Assert.Equal(59, widths.Length);
		Assert.Equal(333, widths[0]);
		Assert.Equal(556, widths['a' - 40]);
		// The total covers a, '(', b, ')' and '\', where widths[0] is '(' (40 - 40) and widths[1]
		// is ')' (41 - 40).
		Assert.Equal(widths['a' - 40] + widths[0] + widths['b' - 40] + widths[1] + widths['\\' - 40], width);
		Assert.DoesNotContain("/FontFile2", raw);

		// A font that is fetched but never drawn with still writes its TrueType dictionary, with
		// an empty Widths array.
		PDFDocument unused = new PDFDocument(1.4f, false);
		unused.Pages.CreatePage().Resource.ResourceManager.GetFontObject("Arial");
		Assert.Matches("/Subtype /TrueType .* /Widths \\[ ?\\]", DocumentTests.Raw(DocumentTests.Save(unused)));
	}

	[Fact]
	public void OtherFontsAreType0AndTheirTextReadsBackThroughToUnicode()
	{
		string pdf = DrawText(1.4f, false, "IPAGothic", "Hello 配賦");

		string raw = DocumentTests.Raw(pdf);
		Assert.Contains("/Subtype /Type0 /Name /F1 /BaseFont /IPAGothic /Encoding /Identity-H /DescendantFonts [", raw);
		Assert.Matches(@"/Subtype /CIDFontType2 /BaseFont /IPAGothic .* /DW \d+ .* /W \[", raw);
		Assert.DoesNotContain("/FontFile2", raw);
		using (PdfDocument doc = PdfDocument.Open(File.ReadAllBytes(pdf)))
		{
			Assert.Equal("Hello 配賦", doc.GetPage(1).Text);
		}
		// 鴨 is glyph 0x8001 in HanaMinA; drawn a second time it comes from the font's cache.
		Assert.Contains("<80018001>Tj", DocumentTests.Raw(DrawText(1.4f, false, "HanaMinA", "鴨鴨")));
	}

	[Fact]
	public void EmbeddedWholeFontAndRenumberedSubsetDrawTheSameGlyphs()
	{
		// é is a composite glyph in Liberation Sans, the face that stands for Arial here.
		string whole = DrawText(1.4f, true, "Arial", "abca é");
		// With 1.5 and embedding, glyph IDs are renumbered from 2 in order of first use: a=0002,
		// b=0003, c=0004, space=0005, é=0006; the base name also gains a six-letter tag.
		string subset = DrawText(1.5f, true, "Arial", "abca é");

		string raw = DocumentTests.Raw(subset);
		Assert.Contains("/F1 1 Tf <000200030004000200050006>Tj", raw);
		Assert.Matches("/BaseFont /[A-Z]{6}\\+LiberationSans /Encoding /Identity-H", raw);
		Assert.DoesNotContain("+", Regex.Match(DocumentTests.Raw(whole), "/BaseFont /[^ ]+").Value);
		// Length1 is the font program's uncompressed length; the whole font must equal the file
		// size, and the subset must lie between 100 bytes and a tenth of that.
		int wholeLength = int.Parse(Regex.Match(DocumentTests.Raw(whole), @"/Length1 (\d+)").Groups[1].Value);
		int subsetLength = int.Parse(Regex.Match(raw, @"/Length1 (\d+)").Groups[1].Value);
		Assert.Equal(File.ReadAllBytes(JalvoRia.PDF.Font.FontReader.GetFilename("Arial")).Length, wholeLength);
		Assert.InRange(subsetLength, 100, wholeLength / 10);
		using (PdfDocument doc = PdfDocument.Open(File.ReadAllBytes(subset)))
		{
			Assert.Equal("abca é", doc.GetPage(1).Text);
		}
		byte [] picture = Render(whole);
		// Requires between 50 dark pixels and half the image, so something was actually drawn.
		Assert.InRange(picture.Count(b => b < 100), 50, picture.Length / 2);
		Assert.Equal(picture, Render(subset));
		Assert.Equal(picture, Render(DrawText(1.4f, false, "Arial", "abca é")));
	}

	[Fact]
	public void CharactersTheFontLacksComeFromItsLinkFont()
	{
		// The per-user EUDC key for the current ANSI code page maps Arial's face name to the
		// IPAGothic file.
		string key = @"EUDC\" + System.Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage;
		string face = new Font("Arial", 10).Name;
		using (Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key))
		{
			rk.SetValue(face, JalvoRia.PDF.Font.FontReader.GetFilename("IPAGothic"));
		}
		try
		{
			string pdf = DrawText(1.4f, false, "Arial", "A配B");

			// The font switches F1, F2, F1 around the CJK character, and each glyph is one
			// two-byte code.
			Assert.Matches(@"/F1 1 Tf <[0-9A-F]{4}>Tj /F2 1 Tf <[0-9A-F]{4}>Tj /F1 1 Tf <[0-9A-F]{4}>Tj", DocumentTests.Raw(pdf));
			using (PdfDocument doc = PdfDocument.Open(File.ReadAllBytes(pdf)))
			{
				Assert.Equal("A配B", doc.GetPage(1).Text);
			}
		}
		finally
		{
			Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, true).DeleteValue(face);
		}
	}

	[Fact]
	public void SystemLinkListSuppliesMissingCharactersWhenTwoEntriesNameOneFace()
	{
		string key = @"SOFTWARE\Microsoft\Windows NT\CurrentVersion\FontLink\SystemLink";
		string face = new Font("Arial", 10).Name;
		FieldInfo table = typeof(FontObject).GetField("s_LinkFontNames", BindingFlags.NonPublic | BindingFlags.Static);
		using (Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(key))
		{
			rk.SetValue("Arial", new string [] {"ipag.ttf,IPAGothic"});
			rk.SetValue(face, new string [] {"ipag.ttf,IPAGothic"});
		}
		// Clearing the cached table makes the next lookup read the SystemLink key, which now holds
		// entries under both "Arial" and the resolved face name.
		table.SetValue(null, null);
		try
		{
			string pdf = DrawText(1.4f, false, "Arial", "A配");

			// The second font's number is not fixed, so it is matched as any digit.
			Assert.Matches(@"/F1 1 Tf <[0-9A-F]{4}>Tj /F\d 1 Tf <[0-9A-F]{4}>Tj", DocumentTests.Raw(pdf));
			Assert.Contains("/BaseFont /IPAGothic", DocumentTests.Raw(pdf));
		}
		finally
		{
			using (Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key, true))
			{
				rk.DeleteValue("Arial");
				rk.DeleteValue(face);
			}
			table.SetValue(null, null);
		}
	}

	[Fact]
	public void CharactersNoFontHasAreDropped()
	{
		string pdf = DrawText(1.4f, false, "Arial", "A\u0F00B");

		// Only two two-byte codes remain, for A and B; the unsupported character is left out.
		Assert.Matches(@"/F1 1 Tf <[0-9A-F]{8}>Tj", DocumentTests.Raw(pdf));
		using (PdfDocument doc = PdfDocument.Open(File.ReadAllBytes(pdf)))
		{
			Assert.Equal("AB", doc.GetPage(1).Text);
		}
	}
}
