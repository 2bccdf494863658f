/*
 * Builds one page's resource dictionary. It adds Font, XObject and Pattern sub-dictionaries only
 * on first use, and it gets the shared objects from the ResourceManager.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Collections;
	using System.Drawing;

	public class ResourcesObject : PDFObject
	{
		public ResourceManager ResourceManager;
		protected Hashtable m_UseFont;
		protected DictionaryObject m_FontDic;
		protected DictionaryObject m_ImageDic;
		protected DictionaryObject m_PatternDic;

		internal ResourcesObject(ResourceManager resman) : base()
		{
			m_UseFont = new Hashtable();
			this.ResourceManager = resman;
			m_Dictionary = new DictionaryObject();
			m_Dictionary["ProcSet"] = new ArrayObject("/PDF", "/Text", "/ImageC", "/ImageB", "/ImageI");
		}

		public override string ToString()
		{
			return base.ToString() + "(Resources)";
		}

		/// <summary>
		/// Looks up by family name only, so style and size are ignored.
		/// </summary>
		internal FontObject GetFontObject(Font font)
		{
			return ResourceManager.GetFontObject(font.Name);
		}

		internal void UseFontObject(FontObject font)
		{
			// A font is tracked by its Number, so it is announced to the ResourceManager and added
			// to the Font dictionary once per page.
			if (!m_UseFont.Contains(font.Number))
			{
				ResourceManager.UseFontObject(font);
				m_UseFont.Add(font.Number, font);
				if (m_FontDic == null)
				{
					m_FontDic = new DictionaryObject();
					m_Dictionary["Font"] = m_FontDic;
				}
				m_FontDic[font.Name] = new ReferenceObject(font);
			}
		}

		internal ImageObject UseImageObject(Image image)
		{
			if (m_ImageDic == null)
			{
				m_ImageDic = new DictionaryObject();
				m_Dictionary["XObject"] = m_ImageDic;
			}
			// Each call sets the entry again under the image object's name.
			ImageObject imgobj = ResourceManager.GetImageObject(image);
			m_ImageDic[imgobj.Name] = new ReferenceObject(imgobj);
			return imgobj;
		}

		internal PatternObject UsePatternObject(TextureBrush brush)
		{
			if (m_PatternDic == null)
			{
				m_PatternDic = new DictionaryObject();
				m_Dictionary["Pattern"] = m_PatternDic;
			}

			PatternObject ptnObj = ResourceManager.GetPatternObject(brush);
			if (!m_PatternDic.ContainsKey(ptnObj.Name))
			{
				m_PatternDic[ptnObj.Name] = new ReferenceObject(ptnObj);
			}

			return ptnObj;
		}
	}
}
