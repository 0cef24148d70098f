/*
 * Holds one character that a keyboard layout produces: its text, the id of its key and up to three
 * modifier ids. It converts to and from an XML "char" element. GetXml writes the same attribute
 * and child names that SetXml reads, so an element produced by one can be loaded by the other.
 */
using System.Linq;
using System.Xml;

namespace TypingTutor.Controls
{
    public class KeyChar
    {
        public KeyChar()
        {
        }

        /// <summary>
        /// Loading from XML fails in the same cases as SetXml.
        /// </summary>
        public KeyChar(XmlNode keyElm)
        {
            SetXml(keyElm);
        }

        /// <summary>
        /// Modifier ids default to 0. GetXml still writes all three modifier children, so a plain
        /// key serializes with three "0" values.
        /// </summary>
        public KeyChar(string keyText, int keyId, int modifierId=0, int modifier2Id=0, int modifier3Id=0)
        {
            KeyText = keyText;
            KeyId = keyId;
            ModifierId = modifierId;
            Modifier2Id = modifier2Id;
            Modifier3Id = modifier3Id;
        }

        public string KeyText { get; set; }
        public int KeyId { get; set; }
        public int ModifierId { get; set; }
        public int Modifier2Id { get; set; }
        public int Modifier3Id { get; set; }

        public XmlElement GetXml(XmlDocument xKeyboardDoc)
        {
            // The key text goes into an attribute and the ids go into child elements, matching how
            // SetXml reads them back.
            XmlElement charElm = xKeyboardDoc.CreateElement("char");

            XmlAttribute keyTextAttr = xKeyboardDoc.CreateAttribute("key_text");
            keyTextAttr.Value = KeyText;
            charElm.Attributes.Append(keyTextAttr);

            XmlElement keyIdElm = xKeyboardDoc.CreateElement("key_id");
            keyIdElm.InnerText = KeyId.ToString();
            charElm.AppendChild(keyIdElm);

            XmlElement modifierIdElm = xKeyboardDoc.CreateElement("modifier_id");
            modifierIdElm.InnerText = ModifierId.ToString();
            charElm.AppendChild(modifierIdElm);

            XmlElement modifier2IdElm = xKeyboardDoc.CreateElement("modifier2_id");
            modifier2IdElm.InnerText = Modifier2Id.ToString();
            charElm.AppendChild(modifier2IdElm);

            XmlElement modifier3IdElm = xKeyboardDoc.CreateElement("modifier3_id");
            modifier3IdElm.InnerText = Modifier3Id.ToString();
            charElm.AppendChild(modifier3IdElm);

            return charElm;
        }

        public void SetXml(XmlNode keyElm)
        {
            // Throws if the key_text attribute or any of the four id children is missing (null
            // reference), or if an id holds non-integer text (FormatException). No defaults are
            // applied here, unlike the constructor's optional modifier arguments.
            KeyText = keyElm.Attributes["key_text"].Value;

            XmlNode keyIdNode = keyElm.SelectSingleNode("key_id");
            KeyId = int.Parse(keyIdNode.InnerText);

            XmlNode modifierIdNode = keyElm.SelectSingleNode("modifier_id");
            ModifierId = int.Parse(modifierIdNode.InnerText);

            XmlNode modifier2IdNode = keyElm.SelectSingleNode("modifier2_id");
            Modifier2Id = int.Parse(modifier2IdNode.InnerText);

            XmlNode modifier3IdNode = keyElm.SelectSingleNode("modifier3_id");
            Modifier3Id = int.Parse(modifier3IdNode.InnerText);
        }
    }
}
