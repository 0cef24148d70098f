/*
 * Holds one named keyboard shortcut as a key plus up to three modifier values. It can be built
 * from text, as read from XML, or from enum values. GetGesture merges the three modifiers into one
 * flag set and builds a WPF KeyGesture from it. GetXml writes the same fields back as text, under
 * the element names the loader reads. Text written by ToString parses again through the string
 * constructor.
 */
using System;
using System.Windows.Input;
using System.Xml;

namespace TypingTutor.Utils
{
	public class ShortcutItem
	{
		/// <summary>
		/// Each text goes through Enum.Parse, which accepts comma-separated flag names, so
		/// "Control, Shift" in one slot sets both flags. An unknown name throws. A blank or
		/// whitespace modifier becomes None. The key has no such fallback and must name a Key
		/// member.
		/// </summary>
		public ShortcutItem(string name, string key, string modifier = null, string modifier2 = null, string modifier3 = null)
		{
			Name = name;

			Key = (Key)Enum.Parse(typeof(Key), key);

			if (!string.IsNullOrWhiteSpace(modifier))
			{
				Modifier = (ModifierKeys)Enum.Parse(typeof(ModifierKeys), modifier);
			}
			else
			{
				Modifier = ModifierKeys.None;
			}

			if (!string.IsNullOrWhiteSpace(modifier2))
			{
				Modifier2 = (ModifierKeys)Enum.Parse(typeof(ModifierKeys), modifier2);
			}
			else
			{
				Modifier2 = ModifierKeys.None;
			}

			if (!string.IsNullOrWhiteSpace(modifier3))
			{
				Modifier3 = (ModifierKeys)Enum.Parse(typeof(ModifierKeys), modifier3);
			}
			else
			{
				Modifier3 = ModifierKeys.None;
			}
		}

		public ShortcutItem(string name, Key key, ModifierKeys modifier = ModifierKeys.None, ModifierKeys modifier2 = ModifierKeys.None, ModifierKeys modifier3 = ModifierKeys.None)
		{
			Name = name;
			Key = key;
			Modifier = modifier;
			Modifier2 = modifier2;
			Modifier3 = modifier3;
		}

		/// <summary>
		/// The fields are enums or a string, so the clone can be changed without affecting the
		/// original.
		/// </summary>
		public ShortcutItem Clone()
		{
			return new ShortcutItem(Name, Key, Modifier, Modifier2, Modifier3);
		}

		public string Name { get; set; }
		public Key Key { get; set; }
		public ModifierKeys Modifier { get; set; }
		public ModifierKeys Modifier2 { get; set; }
		public ModifierKeys Modifier3 { get; set; }

		/// <summary>
		/// True only when the key and all three modifiers are None; a modifier set on its own makes
		/// the item non-empty.
		/// </summary>
		public bool IsEmpty()
		{
			if (Key == Key.None &&
				Modifier == ModifierKeys.None &&
				Modifier2 == ModifierKeys.None &&
				Modifier3 == ModifierKeys.None)
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Returns null for an empty item. Otherwise it ORs the modifiers that are not None, so
		/// Control, None, Shift gives Control|Shift. When no modifier is set it uses the KeyGesture
		/// constructor that takes only a key.
		/// </summary>
		public KeyGesture GetGesture()
		{
			if (IsEmpty())
			{
				return null;
			}

			KeyGesture keyGesture = null;

			Key key = Key;

			ModifierKeys modifier = ModifierKeys.None;

			if (Modifier != ModifierKeys.None)
			{
				if (modifier != ModifierKeys.None)
				{
					modifier |= Modifier;
				}
				else
				{
					modifier = Modifier;
				}
			}

			if (Modifier2 != ModifierKeys.None)
			{
				if (modifier != ModifierKeys.None)
				{
					modifier |= Modifier2;
				}
				else
				{
					modifier = Modifier2;
				}
			}

			if (Modifier3 != ModifierKeys.None)
			{
				if (modifier != ModifierKeys.None)
				{
					modifier |= Modifier3;
				}
				else
				{
					modifier = Modifier3;
				}
			}

			if (modifier != ModifierKeys.None)
			{
				keyGesture = new KeyGesture(key, modifier);
			}
			else
			{
				keyGesture = new KeyGesture(key);
			}

			return keyGesture;
		}

		public XmlElement GetXml(XmlDocument xmlDocument)
		{
			XmlElement shortcutElement = xmlDocument.CreateElement("shortcut");

			XmlElement nameElement = xmlDocument.CreateElement("name");
			nameElement.InnerText = Name;
			shortcutElement.AppendChild(nameElement);

			XmlElement keyElement = xmlDocument.CreateElement("key");
			keyElement.InnerText = Key.ToString();
			shortcutElement.AppendChild(keyElement);

			// Combined flags are written as text such as "Control, Shift", which the string
			// constructor parses back into the same value.
			XmlElement modifierElement = xmlDocument.CreateElement("Modifier");
			modifierElement.InnerText = Modifier.ToString();
			shortcutElement.AppendChild(modifierElement);

			XmlElement modifier2Element = xmlDocument.CreateElement("Modifier2");
			modifier2Element.InnerText = Modifier2.ToString();
			shortcutElement.AppendChild(modifier2Element);

			XmlElement modifier3Element = xmlDocument.CreateElement("Modifier3");
			modifier3Element.InnerText = Modifier3.ToString();
			shortcutElement.AppendChild(modifier3Element);

			return shortcutElement;
		}
	}
}
