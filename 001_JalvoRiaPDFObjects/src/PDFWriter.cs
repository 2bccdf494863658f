/*
 * Serializes values into a stream as Latin-1 bytes, dispatching on runtime type. Strings go out as
 * they are, so callers supply syntax themselves, such as a name's slash. References are written
 * through their ToString as "n 0 R". Arrays and dictionaries recurse into their items.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Collections;
	using System.Globalization;
	using System.IO;
	using System.Text;

	/// <summary>
	/// Writes values in PDF syntax: strings verbatim, numbers in invariant form, arrays, dictionaries,
	/// and a PDFObject held directly as its dictionary inline.
	/// </summary>
	internal class PDFWriter
	{
		private static Encoding s_Latin1 = Encoding.GetEncoding("ISO-8859-1");
		private Stream m_Stream;

		internal PDFWriter(Stream stream)
		{
			m_Stream = stream;
		}

		internal Stream Stream
		{
			get
			{
				return m_Stream;
			}
		}

		internal static byte [] GetBytes(string text)
		{
			return s_Latin1.GetBytes(text);
		}

		/// <summary>
		/// A real number in invariant form with at most four decimals.
		/// </summary>
		internal static string Number(double value)
		{
			// 1/3 becomes "0.3333", 2.0 "2" and 0.5 "0.5".
			return value.ToString("0.####", CultureInfo.InvariantCulture);
		}

		internal void Write(object value)
		{
			if (value is string)
			{
				byte [] data = GetBytes((string)value);
				m_Stream.Write(data, 0, data.Length);
			}
			else if (value is float || value is double)
			{
				// Checked before IFormattable, which float and double also implement, to get the
				// four-decimal form.
				Write(Number(Convert.ToDouble(value)));
			}
			else if (value is IFormattable)
			{
				Write(((IFormattable)value).ToString(null, CultureInfo.InvariantCulture));
			}
			else if (value is bool)
			{
				Write((bool)value ? "true" : "false");
			}
			else if (value is ArrayObject || value is object [])
			{
				Write("[");
				foreach (object o in value is ArrayObject ? ((ArrayObject)value).Values : (IEnumerable)value)
				{
					Write(o);
					// Every item is followed by a space, so output reads "[4 0 R 5 0 R ]".
					Write(" ");
				}
				Write("]");
			}
			else if (value is DictionaryObject)
			{
				Write("<<");
				IDictionaryEnumerator e = ((DictionaryObject)value).GetEnumerator();
				while (e.MoveNext())
				{
					Write(" /" + e.Key + " ");
					Write(e.Value);
				}
				Write(" >>");
			}
			else if (value is PDFObject)
			{
				// Written inline as its dictionary, not as a reference.
				Write(((PDFObject)value).Dictionary);
			}
			else if (value == null)
			{
				Write("null");
			}
			else
			{
				Write(value.ToString());
			}
		}
	}
}
