/*
 * Reads an XML file into a Hashtable that maps element names to inner text, and can write it back
 * flat. The one-argument constructor reads the root's children; the two-argument one reads their
 * children and keeps the first value for each name. Load errors are swallowed, leaving the items
 * read before them.
 */
using System;
using System.Collections;
using System.Xml;

namespace dlls.sys
{
	/// <summary>
	/// XML 设置文件：平面的 appsettings 文件，或按语言分节的文件（合并所有分节）。
	/// </summary>
	public class settings
	{
		private string m_sfilename;
		private Hashtable m_oitems = new Hashtable();

		public settings(string filename)
		{
			m_sfilename = filename;
			LoadDom();
		}

		public settings(string filename, bool all)
		{
			m_sfilename = filename;
			LoadDomCtrl2();
		}

		public Hashtable Items
		{
			get { return m_oitems; }
			set { m_oitems = value; }
		}

		public void LoadDom()
		{
			XmlDocument oDoc = new XmlDocument();
			try
			{
				oDoc.XmlResolver = null;
				oDoc.Load(m_sfilename);
				XmlElement oNode = (XmlElement)oDoc.DocumentElement.FirstChild;
				while (oNode != null)
				{
					// A repeated name makes Add throw, and a comment or other non-element child
					// makes the cast throw. Either way the catch ends loading and keeps the
					// earlier items.
					m_oitems.Add(oNode.Name, oNode.InnerText);
					oNode = (XmlElement)oNode.NextSibling;
				}
			}
			catch (Exception)
			{
			}
		}

		public void LoadDomCtrl2()
		{
			XmlDocument oDoc = new XmlDocument();
			try
			{
				oDoc.XmlResolver = null;
				oDoc.Load(m_sfilename);
				XmlElement oNode = (XmlElement)oDoc.DocumentElement.FirstChild;
				while (oNode != null)
				{
					XmlElement cNode = (XmlElement)oNode.FirstChild;
					while (cNode != null)
					{
						if (m_oitems[cNode.Name] == null)
							m_oitems.Add(cNode.Name, cNode.InnerText);
						cNode = (XmlElement)cNode.NextSibling;
					}
					oNode = (XmlElement)oNode.NextSibling;
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Writes every item under a new appsettings root in Hashtable order and overwrites the
		/// file. Null values become empty elements, and sections read by LoadDomCtrl2 are not kept.
		/// </summary>
		public void SaveDom()
		{
			XmlDocument oDoc = new XmlDocument();
			XmlElement oRoot = oDoc.CreateElement("appsettings");
			oDoc.AppendChild(oRoot);
			foreach (DictionaryEntry de in m_oitems)
			{
				XmlElement oNode = oDoc.CreateElement(de.Key.ToString());
				oNode.InnerText = de.Value == null ? "" : de.Value.ToString();
				oRoot.AppendChild(oNode);
			}
			oDoc.Save(m_sfilename);
		}
	}
}
