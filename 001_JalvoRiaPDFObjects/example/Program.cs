/*
 * Builds a two-page sample PDF from the command-line output path, PDF version and font-embedding
 * flag. It draws Latin and Japanese text, a generated gradient picture and a checkered texture
 * fill in points from each page's top-left corner, then saves the file.
 */
using System;
using System.Drawing;
using System.Globalization;
using JalvoRia.PDF;
using JalvoRia.PDF.Objects;

// Usage: Example.exe output.pdf [version, such as 1.4] [embed: true or false]
class Program
{
	static void Main(string [] args)
	{
		// Parsed with the invariant culture so "1.4" reads as 1.4 under any locale; without the
		// argument 1.4 is used.
		float version = args.Length > 1 ? float.Parse(args[1], CultureInfo.InvariantCulture) : 1.4f;
		bool embed = args.Length > 2 && bool.Parse(args[2]);
		PDFDocument doc = new PDFDocument(version, embed);
		doc.Info.Title = "JalvoRia PDF サンプル";
		doc.Info.Author = "JalvoRia";

		Bitmap picture = new Bitmap(64, 64);
		Bitmap tile = new Bitmap(16, 16);
		for (int y = 0; y < 64; y++)
		{
			for (int x = 0; x < 64; x++)
			{
				picture.SetPixel(x, y, Color.FromArgb(x * 4, y * 4, 160));
				// The tile pixel is written once per 16-pixel repeat, always with the same value,
				// giving 8-pixel orange and white squares.
				tile.SetPixel(x % 16, y % 16, (x / 8 + y / 8) % 2 == 0 ? Color.Orange : Color.White);
			}
		}
		TextureBrush texture = new TextureBrush(tile);
		Font latin = new Font("Arial", 20);
		Font japanese = new Font("IPAGothic", 16);

		PageObject page = doc.Pages.CreatePage();
		JalvoRia.PDF.Drawing.Graphics g = page.GetGraphics();
		g.DrawString("Hello, PDF (A4)", latin, Brushes.Black, 50, 50);
		g.DrawString("日本語のテキスト", japanese, new SolidBrush(Color.DarkBlue), 50, 90);
		g.DrawImage(picture, 50, 130, 128, 128);
		g.FillRectangle(texture, 220, 130, 200, 128);

		PageObject landscape = doc.Pages.CreatePage();
		// 842 by 595 points swaps A4's sides, so this page is landscape.
		landscape.PaperSize = new SizeF(842, 595);
		g = landscape.GetGraphics();
		g.DrawString("Page 2: A4 landscape", latin, Brushes.Red, 50, 50);
		g.DrawImage(picture, 50, 100, 64, 64);
		g.FillRectangle(texture, 150, 100, 300, 64);

		doc.Save(args[0]);
	}
}
