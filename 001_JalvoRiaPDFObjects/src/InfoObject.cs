/*
 * Holds the document information dictionary: string entries stored as StringObject values, plus a
 * creation date set to the current time on construction. A getter for an absent entry returns an
 * empty string, and a null setter removes the entry.
 */
namespace JalvoRia.PDF.Objects
{
	using System;
	using System.Globalization;

	public class InfoObject : PDFObject
	{
		internal InfoObject() : base()
		{
			m_Dictionary = new DictionaryObject();
			CreationDate = DateTime.Now;
		}

		public override string ToString()
		{
			return base.ToString() + "(Info)";
		}

		public string Title
		{
			get
			{
				return (string)Get("Title");
			}
			set
			{
				Set("Title", value);
			}
		}

		public string Author
		{
			get
			{
				return (string)Get("Author");
			}
			set
			{
				Set("Author", value);
			}
		}

		public string Subject
		{
			get
			{
				return (string)Get("Subject");
			}
			set
			{
				Set("Subject", value);
			}
		}

		public string Creator
		{
			get
			{
				return (string)Get("Creator");
			}
			set
			{
				Set("Creator", value);
			}
		}

		public string Producer
		{
			get
			{
				return (string)Get("Producer");
			}
			set
			{
				Set("Producer", value);
			}
		}

		public DateTime CreationDate
		{
			get
			{
				String st = (string)Get("CreationDate");
				// Skips the D: prefix and parses the fourteen digits that follow.
				return DateTime.ParseExact(st.Substring(2), "yyyyMMddHHmmss", CultureInfo.InvariantCulture);
			}
			set
			{
				// PDF date form: D:YYYYMMDDHHmmSS
				Set("CreationDate", "D:" + value.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture));
			}
		}

		/// <summary>
		/// Unwraps the StringObject stored under item.
		/// </summary>
		protected Object Get(String item)
		{
			object ret = this.m_Dictionary[item];
			if (ret != null)
			{
				return ((StringObject)ret).Value;
			}
			else
			{
				return "";
			}
		}

		/// <summary>
		/// A value is stored through its ToString, so any object becomes a PDF string.
		/// </summary>
		protected void Set(string item, object val)
		{
			if (val == null)
			{
				m_Dictionary.Remove(item);
				return;
			}

			m_Dictionary[item] = new StringObject(val.ToString());
		}
	}
}
