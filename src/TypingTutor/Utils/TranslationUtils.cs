/*
 * Translates text between two languages in two ways: by calling a web translation service, and by
 * remapping typed characters from one keyboard layout to another. TranslateText tries the
 * TranslateGoogle request first and falls back to TranslateAzure when that returns nothing or
 * throws. For remapping, the keyboard-based constructor reads both layout XML files once: the
 * source becomes a map from a character to its key and modifiers, and the target becomes per-key
 * VirtualMapping entries. TranslateKeyText and TranslateCharText look up each character in the
 * first map and resolve it in the second. The classes at the end describe the shape of a
 * translation response.
 */
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Text;
using System.Text.Json;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using TypingTutor.Controls;
using Utils;

namespace TypingTutor.Utils
{
    public class TranslationUtils
    {
        public static readonly string TEXT_TRANSLATION_API_ENDPOINT = "https://texttranslation.example/sts/v1.0/issuetoken";

        /// <summary>
        /// Source-layout map from a character's text to its key and modifiers; null when the
        /// language-code constructor is used.
        /// </summary>
        private readonly Dictionary<string, KeyChar>? _keyCharsDict;
        /// <summary>
        /// Target-layout map from key id to the texts that key produces under each modifier
        /// combination.
        /// </summary>
        private readonly Dictionary<int, VirtualMapping>? _virtualChars;
        private readonly string _fromLn;
        private readonly string _toLn;
        private const string endpoint = "https://api.cognitive.microsofttranslator.com";
        private readonly string COGNITIVE_TRANSLATION_KEY = "YOUR_COGNITIVE_TRANSLATION_KEY";
        private readonly string csk = "YOUR_TRANSLATOR_KEY";

        /// <summary>
        /// Static and only ever incremented, so the limit on long texts covers every instance for
        /// the life of the process.
        /// </summary>
        private static int _transCount = 0;
        private static readonly int _transLimit = 100;

        /// <summary>
        /// Reads both layout files and resolves both language codes. A missing file, an unreadable
        /// file or a duplicate character in the source layout makes construction throw.
        /// </summary>
        public TranslationUtils(KeyboardItem fromKeyboardItem, KeyboardItem toKeyboardItem)
        {
            _keyCharsDict = GetCharsDict(fromKeyboardItem.Location);
            _virtualChars = GetVirtualDict(toKeyboardItem.Location);
            var fromLN = LanguageUtils.GetAllLangugeItem(fromKeyboardItem.Language);
            var toLN = LanguageUtils.GetAllLangugeItem(toKeyboardItem.Language);
            _fromLn = LanguageUtils.Get2ISOLangiageCode(fromLN.Culture);
            _toLn = LanguageUtils.Get2ISOLangiageCode(toLN.Culture);
            csk = GetDummy();
        }

        /// <summary>
        /// Leaves both layout maps null, so TranslateKeyText and TranslateCharText return their
        /// input unchanged.
        /// </summary>
        public TranslationUtils(string fromLN, string toLN)
        {
            _fromLn = fromLN;
            _toLn = toLN;
            csk = GetDummy();
        }

        private string GetDummy()
        {
            return "YOUR_TRANSLATOR_KEY";
        }

        /// <summary>
        /// The text is URL-encoded into the query, and a failure to open the browser is logged, not
        /// thrown.
        /// </summary>
        public void OpenTranslationinBrowser(string text)
        {
            var browserOpenStr = $"https://translate.google.com/?sl={_fromLn}&tl={_toLn}&text={HttpUtility.UrlEncode(text)}";

            try
            {
                OtherUtils.OpenBrowser(browserOpenStr);
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        /// <summary>
        /// A blank result or an exception from TranslateGoogle leads to TranslateAzure. A failure
        /// there, including the limit being reached, becomes an ApplicationException with a
        /// localized message.
        /// </summary>
        public string TranslateText(string text)
        {
            try
            {
                try
                {
                    var translationResult = TranslateGoogle(text);
                    if(string.IsNullOrWhiteSpace(translationResult))
                    {
                        // Blocking on Result wraps failures in an AggregateException, which the
                        // outer catch turns into the same localized error.
                        return TranslateAzure(text).Result;
                    }
                    else
                    {
                        return translationResult;
                    }
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    return TranslateAzure(text).Result;
                }
            }
            catch
            {
                throw new ApplicationException(AppUtils.GetLocalString("StrUnabletoTranslate", "Unable to translate the text. Please translate it manually"));
            }
        }

        /// <summary>
        /// The response is a nested JSON array whose first element lists translated segments, each
        /// with the translated text first. For example, segments "Hola" and "mundo" build " Hola
        /// mundo", which is trimmed to "Hola mundo".
        /// </summary>
        private string TranslateGoogle(string text)
        {
            var translation = string.Empty;
            var translateUrl =
                $"https://translate.googleapis.com/translate_a/single?client=gtx&sl={_fromLn}&tl={_toLn}&dt=t&q={Uri.EscapeDataString(text)}";
            var httpClient = new HttpClient();
            var s = httpClient.GetStringAsync(translateUrl).Result;
            var jsonArray = JsonSerializer.Deserialize<List<dynamic>>(s);
            JsonElement json = jsonArray![0];

            foreach (JsonElement element in json.EnumerateArray())
            {
                var enumerator = element.EnumerateArray();
                enumerator.MoveNext();
                translation = translation + $" {Convert.ToString(enumerator.Current)}";
            }
            return translation.Trim();
        }

        public async Task<string> TranslateAzure(string text)
        {
            // Only texts longer than 50 characters count, and the count rises before the empty and
            // same-language checks, so those calls count too. With the limit of 100, the 101st
            // long text throws.
            if (text.Length > 50)
            {
                _transCount++;
            }

            if (_transCount > _transLimit)
            {
                throw new ApplicationException(AppUtils.GetLocalString("StrUnabletoTranslate", "Unable to translate the text. Please translate it manually"));
            }

            var inputText = text;
            var from = _fromLn;
            var to = _toLn;
            var route = "/translate?api-version=3.0" + $"&from={_fromLn}" + $"&to={_toLn}";

            // An empty text or matching source and target languages return the input without a
            // request.
            if (string.IsNullOrEmpty(inputText) || from == to)
            {
                return text;
            }
            // Serializes as a one-element array holding an object with a Text field.
            object[] body = new object[] { new { Text = inputText } };
            var requestBody = JsonSerializer.Serialize(body);

            using (var client = new HttpClient())
            using (var request = new HttpRequestMessage())
            {
                request.Method = HttpMethod.Post;
                request.RequestUri = new Uri(endpoint + route);
                request.Content = new StringContent(requestBody, Encoding.UTF8, "application/json");
                // The stored key is passed through DecryptKey and a character substitution before
                // it is sent as the subscription header.
                request.Headers.Add("Ocp-Apim-Subscription-Key", DecryptKey(csk).Replace('x', '8'));

                var response = await client.SendAsync(request).ConfigureAwait(false);
                var responseBody = await response.Content.ReadAsStringAsync();
                // The response is read as a list of results, each holding a "translations" list of
                // string maps. Only the first translation of the first result is used, with
                // trailing whitespace removed.
                var results = System.Text.Json.JsonSerializer.Deserialize<List<Dictionary<string, List<Dictionary<string, string>>>>>(responseBody);
                var result = results![0]["translations"][0]["text"].TrimEnd();
                return result;
            }
        }

        /// <summary>
        /// Characters missing from the source layout are dropped, and a matched key missing from
        /// the target adds nothing. The result stays null when no character matches, including for
        /// empty text.
        /// </summary>
        public string TranslateKeyText(string text)
        {
            if (_keyCharsDict == null || _virtualChars == null)
            {
                return text;
            }

            string? translatedText = null;
            var charArray = text.ToCharArray();

            for (var i = 0; i < charArray.Length; i++)
            {
                char c = charArray[i];
                if (_keyCharsDict.ContainsKey(c.ToString()))
                {
                    KeyChar keyChar = _keyCharsDict[c.ToString()]!;
                    var txt = GetKeyChar(keyChar);
                    translatedText += txt;
                }
            }

            return translatedText!;
        }

        /// <summary>
        /// Like TranslateKeyText, but characters missing from the source layout are copied through
        /// unchanged. Empty text still returns null.
        /// </summary>
        public string TranslateCharText(string text)
        {
            if (_keyCharsDict == null || _virtualChars == null)
            {
                return text;
            }

            string? translatedText = null;
            var charArray = text.ToCharArray();

            for (var i = 0; i < charArray.Length; i++)
            {
                char c = charArray[i];

                if (_keyCharsDict.ContainsKey(c.ToString()))
                {
                    var keyChar = _keyCharsDict[c.ToString()]!;
                    var txt = GetKeyChar(keyChar);
                    translatedText += txt;
                }
                else
                {
                    translatedText += c.ToString();
                }
            }
            return translatedText!;
        }

        /// <summary>
        /// Each child of keyboard/chars becomes a KeyChar keyed by its text. Dictionary.Add throws
        /// on a repeated text, which fails the constructor.
        /// </summary>
        private Dictionary<string, KeyChar> GetCharsDict(string keyboardPath)
        {
            var keyCharsDict = new Dictionary<string, KeyChar>();
            var xmlDatabase = new XmlDocument();
            xmlDatabase.Load(keyboardPath);
            var keyChars = xmlDatabase.SelectSingleNode("keyboard/chars")!;

            foreach (var node in keyChars.ChildNodes)
            {
                var keyChar = new KeyChar((XmlNode)node!);
                keyCharsDict.Add(keyChar.KeyText!, keyChar);
            }

            return keyCharsDict;
        }

        /// <summary>
        /// Reads the same node list as GetCharsDict, but merges every entry for a key id into one
        /// VirtualMapping, one slot per modifier count.
        /// </summary>
        private Dictionary<int, VirtualMapping> GetVirtualDict(string keyboardPath)
        {
            var virtualChars = new Dictionary<int, VirtualMapping>();
            var xmlDatabase = new XmlDocument();
            xmlDatabase.Load(keyboardPath);
            var keyChars = xmlDatabase.SelectSingleNode("keyboard/chars")!;

            foreach (var node in keyChars.ChildNodes)
            {
                var keyChar = new KeyChar((XmlNode)node!);
                AddVitual(virtualChars, keyChar);
            }

            return virtualChars;
        }

        /// <summary>
        /// The slot depends on how many leading modifier ids are positive: all three fill the third
        /// slot, the first two fill the second, the first alone fills the first, and none fills the
        /// base text. A later entry for the same key and slot overwrites the earlier one. Errors
        /// are logged and that entry is skipped.
        /// </summary>
        private void AddVitual(Dictionary<int, VirtualMapping> virtualChars, KeyChar keyChar)
        {
            try
            {
                if ((keyChar.ModifierId > 0) && (keyChar.Modifier2Id > 0) && (keyChar.Modifier3Id > 0))
                {
                    if (virtualChars.ContainsKey(keyChar.KeyId))
                    {
                        virtualChars[keyChar.KeyId].KeyText3 = keyChar.KeyText;
                        virtualChars[keyChar.KeyId].Modifier31 = keyChar.ModifierId;
                        virtualChars[keyChar.KeyId].Modifier32 = keyChar.Modifier2Id;
                        virtualChars[keyChar.KeyId].Modifier33 = keyChar.Modifier3Id;
                    }
                    else
                    {
                        var vm = new VirtualMapping { KeyText3 = keyChar.KeyText, Modifier31 = keyChar.ModifierId, Modifier32 = keyChar.Modifier2Id, Modifier33 = keyChar.Modifier3Id };
                        virtualChars.Add(keyChar.KeyId, vm);
                    }
                }
                else if ((keyChar.ModifierId > 0) && (keyChar.Modifier2Id > 0))
                {
                    if (virtualChars.ContainsKey(keyChar.KeyId))
                    {
                        virtualChars[keyChar.KeyId].KeyText2 = keyChar.KeyText;
                        virtualChars[keyChar.KeyId].Modifier21 = keyChar.ModifierId;
                        virtualChars[keyChar.KeyId].Modifier22 = keyChar.Modifier2Id;
                    }
                    else
                    {
                        var vm = new VirtualMapping { KeyText2 = keyChar.KeyText, Modifier21 = keyChar.ModifierId, Modifier22 = keyChar.Modifier2Id };
                        virtualChars.Add(keyChar.KeyId, vm);
                    }
                }
                else if (keyChar.ModifierId > 0)
                {
                    if (virtualChars.ContainsKey(keyChar.KeyId))
                    {
                        virtualChars[keyChar.KeyId].KeyText1 = keyChar.KeyText;
                        virtualChars[keyChar.KeyId].Modifier1 = keyChar.ModifierId;
                    }
                    else
                    {
                        var vm = new VirtualMapping { KeyText1 = keyChar.KeyText, Modifier1 = keyChar.ModifierId };
                        virtualChars.Add(keyChar.KeyId, vm);
                    }
                }
                else
                {
                    if (virtualChars.ContainsKey(keyChar.KeyId))
                    {
                        virtualChars[keyChar.KeyId].KeyText = keyChar.KeyText;
                    }
                    else
                    {
                        var vm = new VirtualMapping { KeyText = keyChar.KeyText, };
                        virtualChars.Add(keyChar.KeyId, vm);
                    }
                }
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        /// <summary>
        /// Resolves a source key on the target layout by the same key id and modifier ids; returns
        /// null when the target has no such key.
        /// </summary>
        private string? GetKeyChar(KeyChar keyChar)
        {
            if (_virtualChars!.ContainsKey(keyChar.KeyId))
            {
                return _virtualChars[keyChar.KeyId].GetText(keyChar.ModifierId, keyChar.Modifier2Id, keyChar.Modifier3Id);
            }

            return null;
        }

        /// <summary>
        /// The texts one physical key produces on a layout, unmodified and under one, two or three
        /// modifiers.
        /// </summary>
        private class VirtualMapping
        {
            public KeyControl? KeyControl { get; set; }
            public string? KeyText { get; set; }
            public string? KeyText1 { get; set; }
            public string? KeyText2 { get; set; }
            public string? KeyText3 { get; set; }
            public int Modifier1 { get; set; }
            public int Modifier21 { get; set; }
            public int Modifier22 { get; set; }
            public int Modifier31 { get; set; }
            public int Modifier32 { get; set; }
            public int Modifier33 { get; set; }

            /// <summary>
            /// Modifiers are matched as sets, so order does not matter. For example, with
            /// Modifier21 = 5 and Modifier22 = 7, GetText(7, 5, 0) returns KeyText2. Checks run
            /// from three modifiers down to one, and any combination that does not match falls back
            /// to the unmodified KeyText.
            /// </summary>
            public string? GetText(int modifier = 0, int modifier2 = 0, int modifier3 = 0)
            {
                try
                {
                    if (modifier != 0 && modifier2 != 0 && modifier3 != 0 && Modifier31 != 0 && Modifier32 != 0 && Modifier33 != 0)
                    {
                        if ((modifier == Modifier31 || modifier == Modifier32 || modifier == Modifier33) && (modifier2 == Modifier31 || modifier2 == Modifier32 || modifier2 == Modifier33) && (modifier3 == Modifier31 || modifier3 == Modifier32 || modifier3 == Modifier33))
                        {
                            return KeyText3;
                        }
                    }

                    if ((modifier != 0 && modifier2 != 0 && modifier3 == 0 && Modifier21 != 0 && Modifier22 != 0))
                    {
                        if (((modifier == Modifier21 || modifier == Modifier22)) && ((modifier2 == Modifier21 || modifier2 == Modifier22)))
                        {
                            return KeyText2;
                        }
                    }

                    if (modifier != 0 && modifier2 == 0 && modifier3 == 0 && Modifier1 != 0)
                    {
                        if (modifier == Modifier1)
                        {
                            return KeyText1;
                        }
                    }

                    return KeyText;
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                    return null;
                }
            }
        }

        /// <summary>
        /// Returns the key as it is.
        /// </summary>
        private string DecryptKey(string key)
        {
            return key;
        }

        /// <summary>
        /// Returns privKey followed by key.
        /// </summary>
        private string DecryptKey(string key, string privKey)
        {
            var publicKey = key;
            return privKey + publicKey;
        }
    }

    #region new Azure implementation
    /// <summary>
    /// Shape of one translation result: the detected source language with its score, the source
    /// text, and the list of translations.
    /// </summary>
    public class TranslationResult
    {
        public DetectedLanguage? DetectedLanguage { get; set; }

        public TextResult? SourceText { get; set; }

        public Translation[]? Translations { get; set; }
    }

    public class DetectedLanguage
    {
        public string? Language { get; set; }

        public float Score { get; set; }
    }

    public class TextResult
    {
        public string? Text { get; set; }

        public string? Script { get; set; }
    }

    /// <summary>
    /// One translated text with its target language and its optional transliteration, word
    /// alignment and sentence lengths.
    /// </summary>
    public class Translation
    {
        public string? Text { get; set; }

        public TextResult? Transliteration { get; set; }

        public string? To { get; set; }

        public Alignment? Alignment { get; set; }

        public SentenceLength? SentLen { get; set; }
    }

    public class Alignment
    {
        public string? Proj { get; set; }
    }

    public class SentenceLength
    {
        public int[]? SrcSentLen { get; set; }

        public int[]? TransSentLen { get; set; }
    }
    #endregion
}
