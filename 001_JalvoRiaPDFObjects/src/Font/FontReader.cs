/*
 * Loads a TrueType font file found through fontconfig or the EUDC registry key and maps its table
 * directory. It then builds helper objects for head, hhea, hmtx, cmap and loca that read the raw
 * bytes on demand through FontReader's big-endian accessors. CmapTable turns characters into glyph
 * numbers, HmtxTable gives metrics and LocaTable outline positions. Subset combines them into a
 * standalone smaller font holding only chosen glyphs.
 */
namespace JalvoRia.PDF.Font
{
	using System;
	using System.Collections;
	using System.Diagnostics;
	using System.Globalization;
	using System.IO;
	using System.Text;

	/// <summary>
	/// Reads the tables of a TrueType (glyf) font file that PDF fonts are built from.
	/// </summary>
	internal class FontReader
	{
		internal byte [] m_Data;
		/// <summary>
		/// Table tag to {offset, length}, both absolute within m_Data.
		/// </summary>
		internal Hashtable m_Tables = new Hashtable();
		internal int numGlyphs;
		public HeadTable head;
		public HheaTable hhea;
		public HmtxTable hmtx;
		public CmapTable cmap;
		public LocaTable loca;
		public string AsciiName;

		/// <param name="fontName">face name, or a name with ":LINK" for that face's link file</param>
		/// <param name="parent">reader of the font a link file belongs to</param>
		public FontReader(string fontName, FontReader parent)
		{
			string file = GetFilename(fontName);
			if (file == null)
			{
				throw new FileNotFoundException("No font file for " + fontName);
			}
			m_Data = File.ReadAllBytes(file);

			// numTables is the 16-bit value at byte 4; 16-byte records start at byte 12 with the
			// tag, a checksum, the offset at +8 and the length at +12.
			int count = U16(4);
			for (int i = 0; i < count; i++)
			{
				int rec = 12 + i * 16;
				m_Tables[Encoding.ASCII.GetString(m_Data, rec, 4)] = new int [] { (int)U32(rec + 8), (int)U32(rec + 12) };
			}

			// numGlyphs is 4 bytes into maxp; GetWidth uses it as its upper bound.
			numGlyphs = U16(Table("maxp") + 4);
			head = new HeadTable(this);
			hhea = new HheaTable(this);
			hmtx = new HmtxTable(this);
			cmap = new CmapTable(this);
			loca = new LocaTable(this);
			AsciiName = ReadPostScriptName();
		}

		/// <summary>
		/// The font file of a face name through fontconfig, which also matches metric-compatible
		/// faces; a ":LINK" name gives the link file set up for that face (or SystemDefault) in the
		/// EUDC registry key. Null where there is none.
		/// </summary>
		public static string GetFilename(string fontName)
		{
			// For "Face:LINK" the value named "Face" under EUDC\<current ANSI code page> is read;
			// a missing key, value or file gives null.
			int link = fontName.IndexOf(":LINK");
			if (link != -1)
			{
				Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(
					@"EUDC\" + CultureInfo.CurrentCulture.TextInfo.ANSICodePage);
				string linkFile = rk == null ? null : rk.GetValue(fontName.Substring(0, link)) as string;
				return linkFile != null && File.Exists(linkFile) ? linkFile : null;
			}

			try
			{
				// Quotes are stripped because the name is passed inside quotes; -f "%{file}" makes
				// fc-match print only the matched file's path.
				ProcessStartInfo info = new ProcessStartInfo("fc-match", "-f \"%{file}\" \"" + fontName.Replace("\"", "") + "\"");
				info.UseShellExecute = false;
				info.RedirectStandardOutput = true;
				using (Process p = Process.Start(info))
				{
					string file = p.StandardOutput.ReadToEnd().Trim();
					p.WaitForExit();
					return file.Length > 0 && File.Exists(file) ? file : null;
				}
			}
			catch (System.ComponentModel.Win32Exception)
			{
				// Thrown when fc-match cannot be started; the font then counts as missing.
				return null;
			}
		}

		/// <summary>
		/// Afterwards every read through U16 or the table objects fails.
		/// </summary>
		public void Dispose()
		{
			m_Data = null;
		}

		internal int Table(string tag)
		{
			int [] t = (int [])m_Tables[tag];
			if (t == null)
			{
				throw new InvalidDataException("Font has no " + tag + " table");
			}
			return t[0];
		}

		/// <summary>
		/// Big-endian, as TrueType stores values: bytes 0x01 0x02 read as 258.
		/// </summary>
		internal int U16(int offset)
		{
			return m_Data[offset] << 8 | m_Data[offset + 1];
		}

		internal short S16(int offset)
		{
			// Reinterprets the bits, so 0xFFFE reads as -2.
			return (short)U16(offset);
		}

		internal uint U32(int offset)
		{
			return (uint)(U16(offset) << 16 | U16(offset + 2));
		}

		/// <summary>
		/// A TrueType font whose glyph i is this font's glyph glyphs[i] (-1 leaves it empty), with
		/// the components of composite glyphs carried along behind them and renumbered.
		/// </summary>
		internal byte [] Subset(int [] glyphs)
		{
			// Old glyph numbers by new position; grows as composite components turn up, so the
			// loop also visits those and their own components.
			ArrayList order = new ArrayList(glyphs);
			Hashtable added = new Hashtable();
			int glyf = Table("glyf");
			MemoryStream outlines = new MemoryStream();
			MemoryStream metrics = new MemoryStream();
			MemoryStream offsets = new MemoryStream();
			for (int i = 0; i < order.Count; i++)
			{
				int old = (int)order[i];
				// A negative entry keeps its slot but gets no outline and zero metrics.
				int start = old < 0 ? 0 : loca.glyphDataOffset(old);
				byte [] data = new byte [old < 0 ? 0 : loca.glyphDataOffset(old + 1) - start];
				Array.Copy(m_Data, glyf + start, data, 0, data.Length);
				// A negative numberOfContours in the first two bytes marks a composite glyph.
				if (data.Length > 0 && (short)(data[0] << 8 | data[1]) < 0)
				{
					int flags = 0x20;
					// Component records start after the 10-byte glyph header; flag 0x20 means
					// another record follows.
					for (int c = 10; (flags & 0x20) != 0; )
					{
						flags = data[c] << 8 | data[c + 1];
						int component = data[c + 2] << 8 | data[c + 3];
						if (!added.ContainsKey(component))
						{
							added[component] = order.Count;
							order.Add(component);
						}
						data[c + 2] = (byte)((int)added[component] >> 8);
						data[c + 3] = (byte)(int)added[component];
						// Skips flags and index (4), the arguments (4 bytes with flag 1, else 2)
						// and the transform: 2 for 0x08, 4 for 0x40, 8 for 0x80.
						c += 4 + ((flags & 1) != 0 ? 4 : 2) + ((flags & 8) != 0 ? 2 : (flags & 0x40) != 0 ? 4 : (flags & 0x80) != 0 ? 8 : 0);
					}
				}
				// 32-bit offsets, matching the long loca format set in the head copy below.
				Put32(offsets, (uint)outlines.Length);
				outlines.Write(data, 0, data.Length);
				while (outlines.Length % 4 != 0)
				{
					outlines.WriteByte(0);
				}
				// Every glyph gets a full advance and bearing pair, so numberOfHMetrics becomes
				// the glyph count.
				Put16(metrics, old < 0 ? 0 : hmtx.GetWidth(old));
				Put16(metrics, old < 0 ? 0 : hmtx.GetLeftSideBearing(old));
			}
			// The final offset ends the last glyph, giving count + 1 loca entries.
			Put32(offsets, (uint)outlines.Length);

			SortedList tables = new SortedList(StringComparer.Ordinal);
			foreach (string tag in new string [] { "cvt ", "fpgm", "prep" })
			{
				if (m_Tables.ContainsKey(tag))
				{
					tables[tag] = Copy(tag);
				}
			}
			// In the head copy, byte 51 (indexToLocFormat's low byte) becomes 1 for long offsets
			// and bytes 8 to 11, checkSumAdjustment, are zeroed.
			tables["head"] = Copy("head");
			((byte [])tables["head"])[51] = 1;
			Array.Clear((byte [])tables["head"], 8, 4);
			tables["hhea"] = Copy("hhea");
			tables["maxp"] = Copy("maxp");
			foreach (string tag in new string [] { "hhea", "maxp" })
			{
				byte [] t = (byte [])tables[tag];
				// numberOfHMetrics sits at byte 34 of hhea, numGlyphs at byte 4 of maxp; a count
				// of 300 is written as 0x01 0x2C.
				int at = tag == "hhea" ? 34 : 4;
				t[at] = (byte)(order.Count >> 8);
				t[at + 1] = (byte)order.Count;
			}
			tables["hmtx"] = metrics.ToArray();
			tables["loca"] = offsets.ToArray();
			tables["glyf"] = outlines.ToArray();

			MemoryStream font = new MemoryStream();
			Put32(font, 0x00010000);
			Put16(font, tables.Count);
			Put16(font, 0);
			Put16(font, 0);
			Put16(font, 0);
			// Data starts after the 12-byte header and one 16-byte record per table.
			uint offset = (uint)(12 + 16 * tables.Count);
			foreach (DictionaryEntry t in tables)
			{
				byte [] data = (byte [])t.Value;
				font.Write(Encoding.ASCII.GetBytes((string)t.Key), 0, 4);
				// Sum of the table as big-endian 32-bit words, the last padded with zeros,
				// wrapping on overflow.
				uint sum = 0;
				for (int i = 0; i < data.Length; i += 4)
				{
					for (int j = 0; j < 4; j++)
					{
						sum += (i + j < data.Length ? data[i + j] : 0u) << (24 - 8 * j);
					}
				}
				Put32(font, sum);
				Put32(font, offset);
				Put32(font, (uint)data.Length);
				// Rounded up to a multiple of 4: a 10-byte table advances the offset by 12.
				offset += (uint)(data.Length + 3) / 4 * 4;
			}
			foreach (byte [] data in tables.Values)
			{
				font.Write(data, 0, data.Length);
				font.Write(new byte [3], 0, (4 - data.Length % 4) % 4);
			}
			return font.ToArray();
		}

		private byte [] Copy(string tag)
		{
			int [] t = (int [])m_Tables[tag];
			byte [] data = new byte [t[1]];
			Array.Copy(m_Data, t[0], data, 0, t[1]);
			return data;
		}

		private static void Put16(Stream s, int value)
		{
			s.WriteByte((byte)(value >> 8));
			s.WriteByte((byte)value);
		}

		private static void Put32(Stream s, uint value)
		{
			Put16(s, (int)(value >> 16));
			Put16(s, (int)value);
		}

		/// <summary>
		/// Name ID 6 of the name table, kept to printable ASCII without spaces.
		/// </summary>
		private string ReadPostScriptName()
		{
			int name = Table("name");
			// Name table: record count at +2, string storage offset at +4, then 12-byte records
			// with name ID at +6, length at +8 and storage offset at +10.
			int strings = name + U16(name + 4);
			for (int i = 0; i < U16(name + 2); i++)
			{
				int rec = name + 6 + i * 12;
				if (U16(rec + 6) == 6)
				{
					int platform = U16(rec);
					byte [] raw = new byte [U16(rec + 8)];
					Array.Copy(m_Data, strings + U16(rec + 10), raw, 0, raw.Length);
					// Platform 1 strings are single-byte; all others are read as UTF-16BE.
					string s = platform == 1 ? Encoding.ASCII.GetString(raw) : Encoding.BigEndianUnicode.GetString(raw);
					StringBuilder buf = new StringBuilder();
					foreach (char c in s)
					{
						if (c > ' ' && c < 127 && "[](){}<>/%#".IndexOf(c) == -1)
						{
							buf.Append(c);
						}
					}
					// A record that filters to nothing is skipped and the search goes on.
					if (buf.Length > 0)
					{
						return buf.ToString();
					}
				}
			}
			return "Font";
		}
	}

	internal class HeadTable
	{
		public int unitsPerEm;
		public int xMin;
		public int yMin;
		public int xMax;
		public int yMax;
		internal int indexToLocFormat;

		/// <summary>
		/// unitsPerEm is at 18, the bounding box at 36 to 42, indexToLocFormat at 50 (0 short, 1
		/// long loca).
		/// </summary>
		internal HeadTable(FontReader r)
		{
			int t = r.Table("head");
			unitsPerEm = r.U16(t + 18);
			xMin = r.S16(t + 36);
			yMin = r.S16(t + 38);
			xMax = r.S16(t + 40);
			yMax = r.S16(t + 42);
			indexToLocFormat = r.S16(t + 50);
		}
	}

	internal class HheaTable
	{
		public int ascent;
		public int descent;
		public int advanceWidthMax;
		internal int numberOfHMetrics;

		internal HheaTable(FontReader r)
		{
			int t = r.Table("hhea");
			ascent = r.S16(t + 4);
			descent = r.S16(t + 6);
			advanceWidthMax = r.U16(t + 10);
			numberOfHMetrics = r.U16(t + 34);
		}
	}

	internal class HmtxTable
	{
		private FontReader m_Reader;
		private int m_Offset;

		internal HmtxTable(FontReader r)
		{
			m_Reader = r;
			m_Offset = r.Table("hmtx");
		}

		/// <summary>
		/// Advance width of a glyph in font units; -1 outside the table.
		/// </summary>
		public int GetWidth(int glyph)
		{
			if (glyph < 0 || glyph >= m_Reader.numGlyphs)
			{
				return -1;
			}
			// Glyphs at or past numberOfHMetrics share the last advance: with n = 3, glyph 5 reads
			// record 2.
			int n = m_Reader.hhea.numberOfHMetrics;
			return m_Reader.U16(m_Offset + 4 * (glyph < n ? glyph : n - 1));
		}

		internal int GetLeftSideBearing(int glyph)
		{
			int n = m_Reader.hhea.numberOfHMetrics;
			// Past the full pairs, bearings continue as a 16-bit array: with n = 3, glyph 5's
			// bearing is at m_Offset + 12 + 4.
			return m_Reader.S16(glyph < n ? m_Offset + 4 * glyph + 2 : m_Offset + 4 * n + 2 * (glyph - n));
		}
	}

	/// <summary>
	/// The Unicode BMP subtable (format 4) of the cmap table.
	/// </summary>
	internal class CmapTable
	{
		private FontReader m_Reader;
		private int m_Subtable = -1;

		internal CmapTable(FontReader r)
		{
			m_Reader = r;
			int t = r.Table("cmap");
			for (int i = 0; i < r.U16(t + 2); i++)
			{
				int rec = t + 4 + i * 8;
				int platform = r.U16(rec);
				int encoding = r.U16(rec + 2);
				int sub = t + (int)r.U32(rec + 4);
				// The last format 4 subtable from platform 0 or platform 3 encoding 1 wins; with
				// none, every lookup gives -1.
				if ((platform == 0 || platform == 3 && encoding == 1) && r.U16(sub) == 4)
				{
					m_Subtable = sub;
				}
			}
		}

		/// <summary>
		/// Glyph of a character; -1 where the font lacks it.
		/// </summary>
		public int GetGlyphIndex(char c)
		{
			if (m_Subtable == -1)
			{
				return -1;
			}
			FontReader r = m_Reader;
			// segCountX2 is at +6 and endCode starts at +14, followed by a 2-byte pad and the
			// startCode, idDelta and idRangeOffset arrays, each segCountX2 bytes.
			int segX2 = r.U16(m_Subtable + 6);
			int ends = m_Subtable + 14;
			for (int i = 0; i < segX2; i += 2)
			{
				// The first segment whose end is at or above c is the only candidate; c below its
				// start is unmapped.
				if (c <= r.U16(ends + i))
				{
					int start = r.U16(ends + segX2 + 2 + i);
					if (c < start)
					{
						return -1;
					}
					int delta = r.U16(ends + 2 * segX2 + 2 + i);
					int rangeAt = ends + 3 * segX2 + 2 + i;
					int glyph = c;
					// A nonzero idRangeOffset is a byte distance from its own slot into the glyph
					// array.
					if (r.U16(rangeAt) != 0)
					{
						glyph = r.U16(rangeAt + r.U16(rangeAt) + 2 * (c - start));
						if (glyph == 0)
						{
							return -1;
						}
					}
					// Modulo 65536: 'A' (65) with delta 65507 gives glyph 36.
					glyph = (glyph + delta) & 0xFFFF;
					return glyph == 0 ? -1 : glyph;
				}
			}
			return -1;
		}
	}

	internal class LocaTable
	{
		private FontReader m_Reader;
		private int m_Offset;

		internal LocaTable(FontReader r)
		{
			m_Reader = r;
			m_Offset = r.Table("loca");
		}

		/// <summary>
		/// Offset of glyph i's outline in the glyf table; glyph i + 1's offset ends it.
		/// </summary>
		public int glyphDataOffset(int i)
		{
			// The short format stores offset / 2, so a stored 100 means byte 200.
			return m_Reader.head.indexToLocFormat == 0 ? m_Reader.U16(m_Offset + 2 * i) * 2 : (int)m_Reader.U32(m_Offset + 4 * i);
		}
	}
}
