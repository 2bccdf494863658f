/*
 * Builds the PDF font objects for one TrueType face and turns text into show-text operators.
 * FontObject becomes either a simple TrueType font with WinAnsi encoding or a Type0 font, whose
 * CIDFontType2 descendant, descriptor, optional FontFile2 and ToUnicode CMap are the nested
 * classes. While pages are drawn, SetUseText and GetGlyphIndex record each character used and fall
 * back to linked fonts for characters the face lacks. Commit must run after all text is set,
 * because it writes widths, the CMap and the subset from that record.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Text;
	using System.Collections;
	using System.Drawing;
	using System.Text.RegularExpressions;
	using JalvoRia.PDF.Font;

	public class FontObject : PDFObject
	{
		protected string m_Name;
		protected string m_FontName;
		protected int m_BaseLine;
		protected int m_Descent;
		protected bool m_StandardFont;
		private FontObject [] m_LinkFonts;
		private static object s_LinkFontNamesSync = new object();
		private static Hashtable s_LinkFontNames;
		protected FontObject.ToUnicodeObject m_ToUnicode;
		protected FontObject.CIDFontType2Object m_CIDFontType2;
		/// <summary>
		/// Each key is a used character and each value is (cid &lt;&lt; 16 | gidx). Here cid is the
		/// code written in content and gidx is the glyph in the source font, so cid 3 with gidx
		/// 0x124 is stored as 0x00030124. m_UseFonts maps a character to the font that supplied it.
		/// </summary>
		protected Hashtable m_UseChars;
		protected Hashtable m_UseFonts;
		internal FontReader m_FontReader;
		protected bool m_Embed;

		internal FontObject() : base()
		{
		}

		internal FontObject(int no, string fontName, PDFObjectCollection objs, bool embed, FontObject parentFont) : base()
		{
			m_Embed = embed;

			m_Name = "F" + no;
			m_FontName = fontName;

			m_UseChars = new Hashtable();
			m_UseFonts = new Hashtable();

			// An EUDC font shares its parent's reader, so parentFont must not be null here. Any
			// other font opens its own reader.
			if (fontName.IndexOf(":EUDC") != -1)
			{
				m_FontReader = parentFont.m_FontReader;
			}
			else
			{
				m_FontReader = new FontReader(m_FontName, parentFont == null ? null : parentFont.m_FontReader);
			}

			// Scaled to PDF's 1000 units per em with integer division, so an ascent of 1854 at
			// 2048 units gives 905.
			m_BaseLine = m_FontReader.hhea.ascent * 1000 / m_FontReader.head.unitsPerEm;
			m_Descent = m_FontReader.hhea.descent * 1000 / m_FontReader.head.unitsPerEm;

			// Built even for a simple font, because GetGlyphIndex looks glyphs up through it. Only
			// the Type0 branch adds it to objs.
			m_CIDFontType2 = new CIDFontType2Object(m_FontReader, objs, embed);

			// A simple font is used only below PDF 1.5, without embedding, and for Courier New,
			// Times New Roman or Arial in any case. Everything else becomes Type0 with Identity-H,
			// where each content code is a two-byte CID.
			m_StandardFont = objs.VersionNumver < 1.5 && !embed;
			if (m_StandardFont)
			{
				m_StandardFont = Regex.Match(fontName, "(Courier *New|Times *New *Roman|Arial)", RegexOptions.IgnoreCase).Success;
			}

			m_Dictionary = new DictionaryObject();
			m_Dictionary["Type"] = "/Font";
			m_Dictionary["Subtype"] = m_StandardFont ? "/TrueType" : "/Type0";
			m_Dictionary["Name"] = "/" + m_Name;
			m_Dictionary["BaseFont"] = "/" + m_FontReader.AsciiName;
			m_Dictionary["Encoding"] = m_StandardFont ? "/WinAnsiEncoding" : "/Identity-H";

			if (m_StandardFont)
			{
				FontDescriptorObject desc = new FontDescriptorObject(m_FontReader);
				m_Dictionary["FontDescriptor"] = desc;
			}
			else
			{
				m_ToUnicode = new ToUnicodeObject(m_FontReader, this.Name);

				objs.Add(m_CIDFontType2);
				objs.Add(m_ToUnicode);

				m_Dictionary["DescendantFonts"] = new ArrayObject(
					new ReferenceObject(m_CIDFontType2));
				m_Dictionary["ToUnicode"] = new ReferenceObject(m_ToUnicode);
			}
		}

		public override void Dispose()
		{
			m_FontReader.Dispose();
		}

		public override string ToString()
		{
			return base.ToString() + "(Font)";
		}

		public override void Commit()
		{
			if (m_UseChars == null)
			{
				return;
			}

			if (m_StandardFont)
			{
				// If no characters were used, f stays 0xFFFF and l stays 0, so the width array is
				// empty and the loop never runs. Simple fonts only record codes 32 to 255, so i
				// cannot wrap.
				char f = (char)0xFFFF;
				char l = (char)0;

				foreach (char c in m_UseChars.Keys)
				{
					if (c < f)
					{
						f = c;
					}
					if (c > l)
					{
						l = c;
					}
				}

				m_Dictionary["FirstChar"] = (int)f;
				m_Dictionary["LastChar"] = (int)l;

				Object [] widths = new Object [Math.Max(l - f + 1, 0)];
				HmtxTable hmtx = m_FontReader.hmtx;
				CmapTable cmap = m_FontReader.cmap;
				int unit = m_FontReader.head.unitsPerEm;
				int maxWidth = m_FontReader.hhea.advanceWidthMax * 1000
					/ m_FontReader.head.unitsPerEm;
				int idx = 0;
				for (char i = f; i <= l; i++)
				{
					// Codes between used ones get widths too. A glyph with no metric gets the
					// largest advance, and a width of 1139 at 2048 units gives 556.
					int width = hmtx.GetWidth(cmap.GetGlyphIndex(i));
					if (width == -1)
					{
						width = maxWidth;
					}
					else
					{
						width = width * 1000 / unit;
					}

					widths[idx++] = width;
				}
				m_Dictionary["Widths"] = widths;
			}
			else
			{
				// Whole-font mode can give two characters the same CID. In that case the character
				// that claimed the CID first is removed. Iterating over a copied key list allows
				// removal during the loop.
				Hashtable used = new Hashtable();
				foreach (char c in new ArrayList(m_UseChars.Keys))
				{
					int cid = (int)((uint)m_UseChars[c] >> 16);
					Object o = used[cid];
					if (o != null)
					{
						m_UseChars.Remove((char)o);
					}
					else
					{
						used.Add(cid, c);
					}
				}


				ArrayList useCharList = new ArrayList(m_UseChars.Keys);
				useCharList.Sort();
				char [] useChars = (char [])useCharList.ToArray(typeof(char));
				int [] glyphIdxs = new int [useChars.Length];
				int idx = 0;
				foreach (char c in useChars)
				{
					glyphIdxs[idx++] = (int)((uint)m_UseChars[c] >> 16);
				}

				m_ToUnicode.Commit(useChars, glyphIdxs);
				m_CIDFontType2.Commit(useChars, glyphIdxs);
			}

		}

		public string Name
		{
			get
			{
				return m_Name;
			}
		}

		public string FontName
		{
			get
			{
				return m_FontName;
			}
		}


		public int BaseLine
		{
			get
			{
				return m_BaseLine;
			}
		}

		public int Descent
		{
			get
			{
				return m_Descent;
			}
		}

		internal FontReader FontReader
		{
			get
			{
				return m_FontReader;
			}
		}

		public bool IsStandardFont
		{
			get
			{
				return m_StandardFont;
			}
		}

		/// <summary>
		/// Returns the CID to write for c, or -1 if this font cannot show c, and puts the source
		/// glyph in gidx. Results are cached, so a character always gets the same CID. A simple
		/// font accepts only codes 32 to 255.
		/// </summary>
		public int GetGlyphIndex(char c, out int gidx)
		{
			gidx = -1;
			int cid = -1;

			Object o = m_UseChars[c];
			if (o == null)
			{
				if (!m_StandardFont || (c >= ' ' && c <= 255))
				{
					cid = m_CIDFontType2.GetGlyphIndex(c, out gidx);
					if (cid != -1)
					{
						m_UseChars.Add(c, (uint)(cid << 16 | gidx));
					}
				}
			}
			else
			{
				cid = (int)((uint)o >> 16);
				gidx = (int)(uint)o & 0xFFFF;
			}

			return cid;
		}

		/// <summary>
		/// Returns Tf/Tj operators, with a new string opened whenever the supplying font changes,
		/// e.g. /F1 1 Tf (ab)Tj /F2 1 Tf &lt;0005&gt;Tj. width is the summed advance in
		/// thousandths. Control characters and characters no font can show are skipped.
		/// </summary>
		internal String SetUseText(String text, ResourcesObject res, out int width)
		{
			width = 0;
			StringBuilder buf = new StringBuilder();
			FontObject newFont = null;
			FontObject font = null;
			foreach (char c in text.ToCharArray())
			{
				if (c < ' ')
				{
					continue;
				}

				// The first time a character is seen, the linked fonts are tried in order.
				// GetLinkFontNames lists this font's own name first.
				font = (FontObject)m_UseFonts[c];
				int ogidx = -1;
				int gidx = font == null ? -1 : font.GetGlyphIndex(c, out ogidx);
				if (gidx == -1)
				{
					foreach (FontObject f in GetLinkFonts(res.ResourceManager))
					{
						gidx = f.GetGlyphIndex(c, out ogidx);
						if (gidx != -1)
						{
							m_UseFonts.Add(c, f);
							font = f;
							break;
						}
					}
				}

				if (gidx == -1)
				{
					continue;
				}

				if (newFont != font)
				{
					res.UseFontObject(font);
					if (newFont != null)
					{
						buf.Append((newFont.IsStandardFont ? ")" : ">") + "Tj ");
					}

					buf.Append("/" + font.Name + " 1 Tf " + (font.IsStandardFont ? "(" : "<"));
					newFont = font;
				}

				// Width is taken from the source glyph (ogidx), because in a subset the written
				// CID differs from it.
				int w = font.m_FontReader.hmtx.GetWidth(ogidx);
				if (w < 0)
				{
					w = font.m_FontReader.hhea.advanceWidthMax;
				}
				w = w * 1000 / font.m_FontReader.head.unitsPerEm;
				width += w;

				// Literal strings need backslash, ( and ) escaped. Type0 text is written as four
				// hex digits of the CID.
				if (font.IsStandardFont)
				{
					if (c == '\\' || c == '(' || c == ')')
					{
						buf.Append('\\');
					}
					buf.Append(c);
				}
				else
				{
					buf.Append(gidx.ToString("X4"));
				}
			}


			if (buf.Length > 0)
			{
				buf.Append((newFont.IsStandardFont ? ")" : ">") + "Tj ");
			}
			return buf.ToString();
		}

		/// <summary>
		/// Built once and cached, using the ResourceManager from the first call. The order is the
		/// linked names, then this font's :LINK file (with this as parent), then the system default
		/// :LINK file.
		/// </summary>
		private FontObject [] GetLinkFonts(ResourceManager res)
		{
			if (m_LinkFonts == null)
			{
				ArrayList links = new ArrayList();
				foreach (string fontName in GetLinkFontNames(m_FontName))
				{
					links.Add(res.GetFontObject(fontName));
				}

				if (FontReader.GetFilename(m_FontName + ":LINK") != null)
				{
					links.Add(res.GetFontObject(m_FontName + ":LINK", this));
				}
				if (FontReader.GetFilename("SystemDefault:LINK") != null)
				{
					links.Add(res.GetFontObject("SystemDefault:LINK"));
				}

				m_LinkFonts = (FontObject [])links.ToArray(typeof(FontObject));
			}
			return m_LinkFonts;
		}

		/// <summary>
		/// The registry table is read once per process under the lock; if the key is missing, the
		/// table stays empty and is never read again. A name with no entry gets itself plus the MS
		/// UI Gothic list, if that list exists. Lookups match the exact case of the name.
		/// </summary>
		private static string [] GetLinkFontNames(string fontName)
		{
			ArrayList names = new ArrayList();

			string [] links;

			lock (s_LinkFontNamesSync)
			{
				if (s_LinkFontNames == null)
				{
					s_LinkFontNames = new Hashtable();
					Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.LocalMachine
						.OpenSubKey(@"SOFTWARE\Microsoft\Windows NT\CurrentVersion\FontLink\SystemLink");
					if (rk != null)
					{
						foreach (string name in rk.GetValueNames())
						{
							links = null;
							try
							{
								links = (string [])rk.GetValue(name);
							}
							catch (Exception)
							{	// 例外になったらスキップ
							}
							if (links != null)
							{
								ArrayList list = new ArrayList();
								// Every link list starts with Microsoft Sans Serif, after which
								// the linked family names are added; the font itself is then put
								// first. Of two entries that normalise to one face the later is kept.
								list.Add("Microsoft Sans Serif");
								foreach (string l in links)
								{
									// Entries that do not split into exactly two parts are
									// skipped. The family name is stored as Font.Name reports it.
									string [] nf = l.Split(new char [] {','});
									if (nf.Length == 2)
									{
										System.Drawing.Font font = new System.Drawing.Font(nf[1], 10);
										list.Add(font.Name);
										font.Dispose();
									}
								}
								System.Drawing.Font font2 = new System.Drawing.Font(name, 10);
								list.Insert(0, font2.Name);
								s_LinkFontNames[font2.Name] = (string [])list.ToArray(typeof(string));
								font2.Dispose();
							}
						}
						rk.Close();
					}
				}

				links = (string [])s_LinkFontNames[fontName];
				if (links != null)
				{
					names.AddRange(links);
				}
				else
				{
					names.Add(fontName);
					if (s_LinkFontNames.ContainsKey("MS UI Gothic"))
					{
						names.AddRange((string [])s_LinkFontNames["MS UI Gothic"]);
					}
				}
			}
			return (string [])names.ToArray(typeof(string));
		}



		public class ToUnicodeObject : StreamObject
		{
			internal FontReader m_FontReader;
			protected string m_FontName;
			protected Char [] m_useChars;
			protected Int32 [] m_glyphIdxs;

			internal ToUnicodeObject() : base()
			{
			}

			internal ToUnicodeObject(FontReader fontReader, string fontName) : base()
			{
				m_FontReader = fontReader;
				m_FontName = fontName;

				m_Dictionary = new DictionaryObject();
				m_Dictionary["Length"] = 0;
			}

			public override string ToString()
			{
				return base.ToString() + "(ToUnicode)";
			}

			internal void Commit(Char [] useChars, Int32 [] glyphIdxs)
			{
				m_useChars = useChars;
				m_glyphIdxs = glyphIdxs;

				// Maps each glyph index written in the content back to its character.
				StringBuilder buf = new StringBuilder("/CIDInit /ProcSet findresource begin 12 dict begin begincmap\n"
					+ "/CIDSystemInfo << /Registry (Adobe) /Ordering (UCS) /Supplement 0 >> def\n"
					+ "/CMapName /Adobe-Identity-UCS def /CMapType 2 def\n1 begincodespacerange <0000> <FFFF> endcodespacerange\n");
				for (int i = 0; i < useChars.Length; i++)
				{
					// Each bfchar block holds at most 100 entries, so 250 characters give blocks
					// of 100, 100 and 50.
					if (i % 100 == 0)
					{
						buf.AppendFormat("{0} beginbfchar\n", Math.Min(100, useChars.Length - i));
					}
					buf.AppendFormat("<{0:X4}> <{1:X4}>\n", glyphIdxs[i], (int)useChars[i]);
					if (i % 100 == 99 || i == useChars.Length - 1)
					{
						buf.Append("endbfchar\n");
					}
				}
				buf.Append("endcmap CMapName currentdict /CMap defineresource pop end end");
				byte [] data = Encoding.ASCII.GetBytes(buf.ToString());
				m_MemoryStream.Write(data, 0, data.Length);
			}

		}

		public class CIDFontType2Object : PDFObject
		{
			protected FontObject.FontDescriptorObject m_FontDescriptor;

			internal FontReader m_FontReader;

			internal CIDFontType2Object() : base()
			{
			}

			internal CIDFontType2Object(FontReader fontReader, PDFObjectCollection objs, bool embed) : base()
			{
				m_FontReader = fontReader;

				m_FontDescriptor = embed ? new FontEmbedDescriptorObject(fontReader ,objs) : new FontDescriptorObject(fontReader);

				objs.Add(m_FontDescriptor);

				DictionaryObject cidSystemInfo = new DictionaryObject();
				cidSystemInfo["Registry"] = "(Adobe)";
				cidSystemInfo["Ordering"] = "(Identity)";
				cidSystemInfo["Supplement"] = 0;

				m_Dictionary = new DictionaryObject();
				m_Dictionary["Type"] = "/Font";
				m_Dictionary["Subtype"] = "/CIDFontType2";
				m_Dictionary["BaseFont"] = "/" + m_FontReader.AsciiName;
				m_Dictionary["CIDSystemInfo"] = cidSystemInfo;
				// DW is the largest advance scaled to 1000 units. Commit lists only the glyphs
				// whose width differs from it.
				m_Dictionary["DW"] = m_FontReader.hhea.advanceWidthMax * 1000
					/ m_FontReader.head.unitsPerEm;
				m_Dictionary["FontDescriptor"] = new ReferenceObject(m_FontDescriptor);
			}

			public override string ToString()
			{
				return base.ToString() + "(CIDFontType2)";
			}

			internal void Commit(Char [] useChars, Int32 [] glyphIdxs)
			{
				int defaultSpace = (int)m_Dictionary["DW"];
				HmtxTable hmtx = m_FontReader.hmtx;
				CmapTable cmap = m_FontReader.cmap;
				int unit = m_FontReader.head.unitsPerEm;
				StringBuilder buf = new StringBuilder();
				buf.Append('[');
				// Widths are keyed by CID as single entries, so DW 1000 with CID 3 at width 500
				// adds 3[500]. Glyphs with no metric are left out and take DW.
				for (int i = 0; i < useChars.Length; i++)
				{
					int gidx = cmap.GetGlyphIndex(useChars[i]);
					int w = hmtx.GetWidth(gidx);
					if (w == -1)
					{
						continue;
					}
					w = w * 1000 / unit;
					if (w != defaultSpace)
					{
						buf.AppendFormat("{0}[{1}]", glyphIdxs[i], w);
					}
				}
				buf.Append(']');
				m_Dictionary["W"] = buf.ToString();
				m_FontDescriptor.Commit(useChars, glyphIdxs);
			}

			public int GetGlyphIndex(char c, out int gidx)
			{
				return m_FontDescriptor.GetGlyphIndex(c, out gidx);
			}

			public FontObject.FontDescriptorObject FontDescriptor
			{
				get
				{
					return m_FontDescriptor;
				}
			}
		}

		/// <summary>
		/// The scaled metrics of a non-embedded font. CapHeight, ItalicAngle and StemV are fixed,
		/// and Flags 32 is the Nonsymbolic bit.
		/// </summary>
		public class FontDescriptorObject : PDFObject
		{
			internal FontReader m_FontReader;

			internal FontDescriptorObject() : base()
			{
			}

			internal FontDescriptorObject(FontReader fontReader) : base()
			{
				m_FontReader = fontReader;
				int unit = m_FontReader.head.unitsPerEm;
				HheaTable hhea = m_FontReader.hhea;
				HeadTable head = m_FontReader.head;

				m_Dictionary = new DictionaryObject();
				m_Dictionary["Type"] = "/FontDescriptor";
				m_Dictionary["FontName"] = "/" + m_FontReader.AsciiName;
				m_Dictionary["Ascent"] = hhea.ascent * 1000 / unit;
				m_Dictionary["CapHeight"] = 500;
				m_Dictionary["Descent"] = hhea.descent * 1000 / unit;
				m_Dictionary["Flags"] = 32;
				m_Dictionary["FontBBox"] = new ArrayObject(
					head.xMin * 1000 / unit,
					head.yMin * 1000 / unit,
					head.xMax * 1000 / unit,
					head.yMax * 1000 / unit);

				m_Dictionary["ItalicAngle"] = 0;
				m_Dictionary["StemV"] = 0;
			}

			public override string ToString()
			{
				return base.ToString() + "(FontDescriptor)";
			}

			public virtual void Commit(Char [] useChars, Int32 [] glyphIdxs)
			{
			}

			public virtual int GetGlyphIndex(char c, out int gidx)
			{
				return GetGlyphIndex(c, false, out gidx);
			}

			protected int GetGlyphIndex(char c, bool chkEudc, out int gidx)
			{
				gidx = -1;

				// 外字の場合にチェックする
				if (!chkEudc || c < 0xE000 || c > 0xF8FF)
				{
					gidx = m_FontReader.cmap.GetGlyphIndex(c);

					if (gidx != -1)
					{
						// Space characters have no outline, so they are kept. Any other glyph
						// whose loca entry spans zero bytes returns -1, which lets a linked font
						// supply it.
						if (c != ' ' && c != 0x3000)
						{
							// Unicodeの特殊な場合を除外
							if (c < 0x2000 || c > 0x200A)
							{
								// glyf が 0 だと emboss されないので。
								if (m_FontReader.loca.glyphDataOffset(gidx + 1)
									- m_FontReader.loca.glyphDataOffset(gidx) == 0)
								{
									gidx = -1;
								}
							}
						}
					}
				}

				return gidx;
			}
		}

		public class FontEmbedDescriptorObject : FontDescriptorObject
		{
			protected FontFileObject m_FontFile;
			protected Hashtable m_UseChars;
			protected bool m_DontOptimize;

			internal FontEmbedDescriptorObject(FontReader fontReader, PDFObjectCollection objs) : base(fontReader)
			{
				// Below PDF 1.5 the whole font is embedded and CIDs equal source glyphs. Otherwise
				// a subset is built.
				m_DontOptimize = objs.VersionNumver < 1.5;

				m_FontFile = new FontFileObject(m_FontReader, m_DontOptimize);

				// 埋め込みしたい文字のリスト
				m_UseChars = new Hashtable();

				objs.Add(m_FontFile);
				if (!m_DontOptimize)
				{
					// A subset is named with a six-letter tag, here from its place in the document.
					string tag = "";
					// Base-26 digits of objs.Count, padded with A, so 27 gives AAAABB. The renamed
					// AsciiName is on the shared reader and is read later for BaseFont, so
					// BaseFont carries the tag too.
					for (int n = objs.Count, i = 0; i < 6; i++, n /= 26)
					{
						tag = (char)('A' + n % 26) + tag;
					}
					m_FontReader.AsciiName = tag + "+" + m_FontReader.AsciiName;
					m_Dictionary["FontName"] = "/" + m_FontReader.AsciiName;
				}
				// Flags 4 is the Symbolic bit.
				m_Dictionary["Flags"] = 4;
				m_Dictionary["FontFile2"] = new ReferenceObject(m_FontFile);
			}

			public override void Commit(Char [] useChars, Int32 [] glyphIdxs)
			{
				m_FontFile.Commit(useChars, glyphIdxs);
			}

			/// <summary>
			/// In a subset, characters get CIDs in order of first use starting at 2, so the first
			/// gets 2 and the next 3, because glyphs 0 and 1 keep their places. gidx still holds
			/// the source glyph.
			/// </summary>
			public override int GetGlyphIndex(char c, out int gidx)
			{
				gidx = -1;
				if (m_DontOptimize)
				{
					return base.GetGlyphIndex(c, out gidx);
				}

				Object o = m_UseChars[c];
				if (o == null)
				{
					int glyphIdx = GetGlyphIndex(c, false, out gidx);
					if (glyphIdx == -1)
					{
						return -1;
					}
					o = m_UseChars.Count + 2;
					m_UseChars.Add(c, o);
				}

				return (int)o;
			}
		}

		public class FontFileObject : StreamObject
		{
			internal FontReader m_FontReader;
			protected Char [] m_useChars;
			protected Int32 [] m_glyphIdxs;
			protected bool m_DontOptimize;

			internal FontFileObject() : base()
			{
			}

			internal FontFileObject(FontReader fontReader, bool dontOptimize) : base()
			{
				m_FontReader = fontReader;
				m_DontOptimize = dontOptimize;
			}

			public override string ToString()
			{
				return base.ToString() + "(FontFile2)";
			}

			/// <summary>
			/// The FontFile2 stream: below PDF 1.5 the whole font; from 1.5 a subset whose glyph
			/// glyphIdxs[i] draws useChars[i], glyphs 0 and 1 kept from the font.
			/// </summary>
			public void Commit(Char [] useChars, Int32 [] glyphIdxs)
			{
				m_useChars = useChars;
				m_glyphIdxs = glyphIdxs;

				byte [] data = m_FontReader.m_Data;
				if (!m_DontOptimize)
				{
					// Maps each subset glyph to its source glyph. If A has CID 3 and B has CID 2,
					// the array is [0, 1, glyph of B, glyph of A].
					int [] glyphs = new int [2 + glyphIdxs.Length];
					for (int i = 0; i < glyphs.Length; i++)
					{
						glyphs[i] = i < 2 ? i : -1;
					}
					for (int i = 0; i < useChars.Length; i++)
					{
						glyphs[glyphIdxs[i]] = m_FontReader.cmap.GetGlyphIndex(useChars[i]);
					}
					data = m_FontReader.Subset(glyphs);
				}
				m_Dictionary["Length1"] = data.Length;
				m_MemoryStream.Write(data, 0, data.Length);
			}
		}
	}
}
