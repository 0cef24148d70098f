/*
 * Reads the shipped keyboard files and SampleKeys.xml from the program folder. It checks that
 * every char points at keys that exist, that each finger has at most one rest key, and that some
 * key assignments in the US layout are fixed. It also round-trips KeyChar through XML text and
 * pins how SampleKey reads a key node with missing or oddly cased parts.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using TypingTutor.Controls;
using TypingTutor.Utils;
using Xunit;

namespace TypingTutor.Tests
{
    /// <summary>
    /// The keyboard data that KeyboardControl reads (SetXml, HighlightKey, LoadSampleKeys), through
    /// the parts that need no WPF: KeyChar and SampleKey.
    /// </summary>
    public class KeyboardTests
    {
        /// <summary>
        /// Path parts are joined under the program folder, for example ("Keyboards", "English US
        /// Qwerty.keyboard").
        /// </summary>
        private static XmlDocument Load(params string[] path)
        {
            var doc = new XmlDocument();
            doc.Load(Path.Combine(FileUtils.GetAppPath(), Path.Combine(path)));
            return doc;
        }

        [Fact]
        public void ShippedKeyboardsMapEveryCharToTheirKeysAndRestOneKeyPerFinger()
        {
            foreach (var name in new[] { "English US Qwerty", "Numeric Keypad" })
            {
                var doc = Load("Keyboards", name + ".keyboard");
                Assert.Equal(name, doc.SelectSingleNode("keyboard").Attributes["name"].Value);
                // Keys are indexed by their id attribute. ToDictionary throws on a repeated id, so
                // this also checks that ids are unique.
                var keys = doc.SelectNodes("keyboard/keys/key").Cast<XmlNode>().ToDictionary(k => int.Parse(k.Attributes["id"].Value));
                // Chars are keyed by KeyText, so a char listed twice would make the test fail
                // here.
                var chars = doc.SelectNodes("keyboard/chars/char").Cast<XmlNode>().Select(c => new KeyChar(c)).ToDictionary(c => c.KeyText);
                // Only the first modifier is checked against the keys, and 0 means the char has no
                // modifier.
                Assert.All(chars.Values, c => Assert.True(keys.ContainsKey(c.KeyId) && (c.ModifierId == 0 || keys.ContainsKey(c.ModifierId)), c.KeyText));
                // A key counts as a rest key only when finger_start is exactly "True". Equal
                // counts before and after Distinct mean that no finger rests on two keys.
                var restFingers = keys.Values.Where(k => k.SelectSingleNode("finger_start").InnerText == "True")
                    .Select(k => Enum.Parse<Fingers>(k.SelectSingleNode("finger").InnerText)).ToList();
                Assert.Equal(restFingers.Count, restFingers.Distinct().Count());
                // what the views highlight at a line end or after an error
                Assert.Contains("\r", chars.Keys);
                Assert.Contains("\n", chars.Keys);
            }

            var us = Load("Keyboards", "English US Qwerty.keyboard").SelectNodes("keyboard/chars/char").Cast<XmlNode>().Select(c => new KeyChar(c)).ToDictionary(c => c.KeyText);
            // "\\b" is the two characters backslash and b, not a backspace. It sits on key 2 with
            // no modifier.
            Assert.Equal((2, 0), (us["\\b"].KeyId, us["\\b"].ModifierId));
            // Tab is on key 3 and space is on key 18.
            Assert.Equal((3, 18), (us["\t"].KeyId, us[" "].KeyId));
            // an upper-case letter is its letter key with the other hand's shift
            Assert.Equal((44, 117), (us["A"].KeyId, us["A"].ModifierId));
            // Lower-case j has no modifier, while J uses shift 116 and A uses shift 117.
            Assert.Equal((0, 116), (us["j"].ModifierId, us["J"].ModifierId));
        }

        [Fact]
        public void CharsSurviveSavingAndReadingBack()
        {
            var doc = new XmlDocument();
            var chars = doc.AppendChild(doc.CreateElement("chars"));
            // Tab and € must survive being written as XML text and parsed again, and so must up to
            // four key ids.
            var written = new[] { new KeyChar("\t", 3), new KeyChar("\\b", 2), new KeyChar("€", 49, 118, 120, 117) };
            foreach (var keyChar in written)
                chars.AppendChild(keyChar.GetXml(doc));
            var saved = new StringWriter();
            doc.Save(saved);

            var read = new XmlDocument();
            read.LoadXml(saved.ToString());
            var back = read.SelectNodes("chars/char").Cast<XmlNode>().Select(n => new KeyChar(n)).ToList();
            Assert.Equal(written.Select(c => (c.KeyText, c.KeyId, c.ModifierId, c.Modifier2Id, c.Modifier3Id)),
                back.Select(c => (c.KeyText, c.KeyId, c.ModifierId, c.Modifier2Id, c.Modifier3Id)));

            // A char element with no content or attributes throws NullReferenceException rather
            // than giving an empty KeyChar.
            Assert.Throws<NullReferenceException>(() => new KeyChar(read.CreateElement("char")));
        }

        [Fact]
        public void SampleKeysReadWithTheirFingersAndOnlyExactTrue()
        {
            var samples = Load("Resources", "Other", "SampleKeys.xml").SelectNodes("samplekeys/keys/key").Cast<XmlNode>().Select(n => new SampleKey(n)).ToList();
            // Every finger name in the samples must parse as a Fingers value.
            Assert.All(samples, s => Assert.True(Enum.TryParse<Fingers>(s.Finger, out _), s.Finger));
            var a = samples.Single(s => s.Id == 44);
            // Id 44, which types "A" in the US layout, is a left-pinky rest key and not a
            // modifier.
            Assert.Equal(("LeftPinky", true, false), (a.Finger, a.FingerRest, a.Modifier));
            // Id 116, the shift used for "J", is marked as a modifier.
            Assert.True(samples.Single(s => s.Id == 116).Modifier);

            // a missing node is logged: the flags read before it keep their values, the rest stay false
            var doc = new XmlDocument();
            // finger_start is "true" in lower case, so FingerRest stays false. With no modifier
            // node, the return flag after it is not read, and IsReturn stays false even though the
            // XML says True.
            doc.LoadXml("<key id=\"7\"><finger>RightThumb</finger><finger_start>true</finger_start><return>True</return></key>");
            var partial = new SampleKey(doc.DocumentElement);
            Assert.Equal((7, "RightThumb", false, false, false), (partial.Id, partial.Finger, partial.FingerRest, partial.Modifier, partial.IsReturn));
        }
    }
}
