/*
 * Holds per-key layout data: an id, a finger name, and flags for resting position, modifier and
 * return. It is built either directly or from an XML node, and classifies a key by checking its id
 * against two fixed lists.
 */
using System;
using System.Linq;
using System.Xml;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    public class SampleKey
    {
        public SampleKey(int id, string finger, bool fingerRest, bool modifier, bool isReturn) 
        {
            Id = id;
            Finger = finger;
            FingerRest = fingerRest;
            Modifier = modifier;
            IsReturn = isReturn;
        }

        public SampleKey(System.Xml.XmlNode xmlNode)
        {
            // The id is parsed outside the try, so a missing or non-numeric id attribute throws to
            // the caller instead of being logged.
            Id = int.Parse( xmlNode.Attributes["id"].Value);
            // Fields load in order. If a child is missing, the exception is logged and every later
            // field keeps its default (null finger, false flags), leaving a partly filled key.
            try
            {
                XmlNode fingerNode = xmlNode.SelectSingleNode("finger");
                Finger = fingerNode.InnerText;
                XmlNode fingerStartNode = xmlNode.SelectSingleNode("finger_start");
                // A flag is true only for the exact text "True"; "true" or any other text gives
                // false.
                FingerRest = fingerStartNode.InnerText == "True";
                XmlNode modifierNode = xmlNode.SelectSingleNode("modifier");
                Modifier = modifierNode.InnerText == "True";
                XmlNode returnNode = xmlNode.SelectSingleNode("return");
                IsReturn = returnNode.InnerText == "True";
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        public int Id { get; set; }
        public string Finger { get; set; }
        public bool FingerRest { get; set; }
        public bool Modifier { get; set; }
        public bool IsReturn { get; set; }

        public bool IsSpaceKey
        {
            get 
            {
                // Membership in this fixed list of four ids is the only test; Finger and the flags
                // are not consulted.
                int[] spaceKeyIds = { 18, 3, 6, 2 };
                if (spaceKeyIds.Contains(Id))
                    return true;
                return false;
            }
        }

        public bool IsSystemKey
        {
            get
            {
                int[] systemKeyIds = { 8, 70, 71, 125 };
                if (systemKeyIds.Contains(Id))
                    return true;
                return false;
            }
        }
    }
}
