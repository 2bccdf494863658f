namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Collections;
	using System.Drawing;

	/// <summary>
	/// Shares fonts, images and patterns among the pages of one document.
	/// </summary>
	public class ResourceManager
	{
		protected PDFObjectCollection m_Objects;
		protected bool m_Embed;
		protected Hashtable m_Fonts = new Hashtable();
		protected Hashtable m_Images = new Hashtable();
		protected ArrayList m_Patterns = new ArrayList();

		internal ResourceManager(PDFObjectCollection objs, bool embed)
		{
			m_Objects = objs;
			m_Embed = embed;
		}

		internal ResourcesObject CreateResourcesObject()
		{
			return new ResourcesObject(this);
		}

		public FontObject GetFontObject(string fontName)
		{
			return GetFontObject(fontName, null);
		}

		/// <summary>
		/// One font object per name; parentFont hands its reader on to a font's link file.
		/// </summary>
		public FontObject GetFontObject(string fontName, FontObject parentFont)
		{
			FontObject font = (FontObject)m_Fonts[fontName];
			if (font == null)
			{
				font = new FontObject(m_Fonts.Count + 1, fontName, m_Objects, m_Embed, parentFont);
				m_Objects.Add(font);
				m_Fonts.Add(fontName, font);
			}
			return font;
		}

		/// <summary>
		/// A page draws with font. Fonts are document objects already, written once whatever pages
		/// use them, so there is nothing more to share.
		/// </summary>
		internal void UseFontObject(FontObject font)
		{
		}

		internal ImageObject GetImageObject(Image image)
		{
			ImageObject img = (ImageObject)m_Images[image];
			if (img == null)
			{
				img = new ImageObject(image, "Im" + (m_Images.Count + 1));
				m_Objects.Add(img);
				m_Images.Add(image, img);
			}
			return img;
		}

		internal PatternObject GetPatternObject(TextureBrush brush)
		{
			foreach (PatternObject p in m_Patterns)
			{
				if (p.Equals(brush))
				{
					return p;
				}
			}
			PatternObject ptn = new PatternObject(brush, GetImageObject(brush.Image));
			ptn.Name = "P" + (m_Patterns.Count + 1);
			m_Objects.Add(ptn);
			m_Patterns.Add(ptn);
			return ptn;
		}
	}
}
