/*
 * Keeps one dictionary of shortcuts for the whole process, keyed by name. It is filled lazily from
 * Shortcuts.xml in the app data folder, and Save writes it back there. If that file is missing,
 * the bundled copy under the app path is copied over first. In debug builds the bundled copy is
 * read and written directly instead. Callers look up gestures by name through GetGesture.
 */
using System.Collections.Generic;
using System.IO;
using System.Windows.Input;
using System.Xml;

namespace TypingTutor.Utils
{
	public static class ShortcutUtils
	{
		static Dictionary<string, ShortcutItem> _shortcuts = new Dictionary<string, ShortcutItem>();

		/// <summary>
		/// Reloads whenever the dictionary is empty, so a store that has been cleared refills on
		/// its next read. A dictionary assigned through the setter is kept only while it has
		/// entries.
		/// </summary>
		public static Dictionary<string, ShortcutItem> Shortcuts
		{
			get
			{
				if (_shortcuts.Count < 1)
				{
					LoadShortcuts();
				}

				return _shortcuts;
			}

			set
			{
				_shortcuts = value;
			}
		}

		public static bool IsDebug() => AppUtils.IsDebug();

		public static void Clear()
		{
			_shortcuts.Clear();
		}

		public static void Add(ShortcutItem shortcutItem)
		{
			// Dictionary.Add throws if the name is already present.
			_shortcuts.Add(shortcutItem.Name, shortcutItem);
		}

		public static void LoadShortcuts()
		{
			try
			{
				Clear();

				string path = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Shortcuts.xml");

				if (!File.Exists(path) || IsDebug())
				{
					string sourceFile = Path.Combine(FileUtils.GetAppPath(), "Resources", "Other", "Shortcuts.xml");

					if (IsDebug())
					{
						path = sourceFile;
					}
					else
					{
						FileUtils.CopyFile(sourceFile, path);
					}
				}

				XmlDocument xmlDocument = new XmlDocument();

				xmlDocument.Load(path);

				XmlNodeList xmlNodeList = xmlDocument.SelectNodes("shortcuts/shortcut");

				// A duplicate name or a missing child element throws inside the loop. The catch
				// below only logs it, so the dictionary keeps the shortcuts read before the
				// failure.
				foreach (XmlNode xmlNode in xmlNodeList)
				{
					string name = xmlNode.SelectSingleNode("name").InnerText;
					string key = xmlNode.SelectSingleNode("key").InnerText;
					string modifier = xmlNode.SelectSingleNode("Modifier").InnerText;
					string modifier2 = xmlNode.SelectSingleNode("Modifier2").InnerText;
					string modifier3 = xmlNode.SelectSingleNode("Modifier3").InnerText;

					ShortcutItem shortcutItem = new ShortcutItem(name, key, modifier, modifier2, modifier3);

					_shortcuts.Add(name, shortcutItem);
				}
			}
			catch (System.Exception ex)
			{
				LogUtils.Log(ex);
			}
		}

		public static void Save()
		{
			// An empty store is never written, so Save cannot replace the file with an empty list.
			if (_shortcuts.Count < 1)
			{
				return;
			}

			string path = Path.Combine(FileUtils.GetAppDataPath(), "Resources", "Shortcuts.xml");

			if (!File.Exists(path))
			{
				string sourceFile = Path.Combine(FileUtils.GetAppPath(), "Resources", "Other", "Shortcuts.xml");

				if (IsDebug())
				{
					path = sourceFile;
				}
				else
				{
					FileUtils.CopyFile(sourceFile, path);
				}
			}

			XmlDocument xmlDocument = new XmlDocument();

			XmlElement element = xmlDocument.CreateElement("shortcuts");
			xmlDocument.AppendChild(element);

			foreach (ShortcutItem item in _shortcuts.Values)
			{
				XmlElement xmlElement = item.GetXml(xmlDocument);
				element.AppendChild(xmlElement);
			}

			xmlDocument.Save(path);
		}

		/// <summary>
		/// Returns null when the name is unknown or loading fails.
		/// </summary>
		public static KeyGesture GetGesture(string name)
		{
			try
			{
				if (_shortcuts.Count < 1)
				{
					LoadShortcuts();
				}

				if (Shortcuts.ContainsKey(name))
				{
					return Shortcuts[name].GetGesture();
				}
			}
			catch (System.Exception ex)
			{
				LogUtils.Log(ex);
			}

			return null;
		}
	}
}
