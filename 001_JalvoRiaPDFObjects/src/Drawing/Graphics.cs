namespace JalvoRia.PDF.Drawing
{
	using System;
	using System.Drawing;
	using JalvoRia.PDF.Objects;

	/// <summary>
	/// Draws on a page in points from its top-left corner, as System.Drawing does, writing content
	/// operators in PDF space, whose origin is the bottom-left corner.
	/// </summary>
	public class Graphics : ContentObject
	{
		protected PageObject m_Page;

		/// <param name="surface">the caller's own surface; nothing is drawn on it here</param>
		internal Graphics(PageObject page, System.Drawing.Graphics surface) : base()
		{
			m_Page = page;
		}

		public override string ToString()
		{
			return base.ToString() + "(Graphics)";
		}

		/// <summary>
		/// Text with its top at y; characters no font has are left out.
		/// </summary>
		public void DrawString(string s, System.Drawing.Font font, Brush brush, float x, float y)
		{
			ResourcesObject res = m_Page.Resource;
			FontObject fontObj = res.GetFontObject(font);
			int width;
			string text = fontObj.SetUseText(s, res, out width);
			float size = font.SizeInPoints;
			Append("q " + Fill(brush) + " BT " + Format(size, 0, 0, size, x, Y(y + size * fontObj.BaseLine / 1000))
				+ " Tm " + text + "ET Q\n");
		}

		public void DrawImage(Image image, float x, float y, float width, float height)
		{
			ImageObject img = m_Page.Resource.UseImageObject(image);
			Append("q " + Format(width, 0, 0, height, x, Y(y + height)) + " cm /" + img.Name + " Do Q\n");
		}

		public void FillRectangle(Brush brush, float x, float y, float width, float height)
		{
			Append("q " + Fill(brush) + " " + Format(x, Y(y + height), width, height) + " re f Q\n");
		}

		private float Y(float y)
		{
			return m_Page.PaperSize.Height - y;
		}

		/// <summary>
		/// Fill colour operators: a SolidBrush's colour, or a TextureBrush's pattern.
		/// </summary>
		private string Fill(Brush brush)
		{
			if (brush is TextureBrush)
			{
				return "/Pattern cs /" + m_Page.Resource.UsePatternObject((TextureBrush)brush).Name + " scn";
			}
			Color c = ((SolidBrush)brush).Color;
			return Format(c.R / 255f, c.G / 255f, c.B / 255f) + " rg";
		}

		private static string Format(params float [] values)
		{
			string [] s = new string [values.Length];
			for (int i = 0; i < values.Length; i++)
			{
				s[i] = PDFWriter.Number(values[i]);
			}
			return string.Join(" ", s);
		}
	}
}
