/*
 * Holds an exam's settings, its candidate and result fields, and an optional logo, and round-trips
 * them through an XML document rooted at an "exam" element. Load parses a file and hands it to
 * SetXml, which copies each recognized child element into the matching property, while Save writes
 * the document built by GetXml. The properties are plain wrappers with no checks, so whatever the
 * XML or a caller supplies is stored as given. The logo travels as base64 text: GetXml encodes it
 * through ImageToBase64 and SetXml decodes it through Base64ToImage.
 */
using System;
using System.IO;
using System.Windows.Media.Imaging;
using System.Xml;
using TypingTutor.Utils;

namespace TypingTutor.Models
{
    public class Exam
    {
        /// <summary>
        /// _id and _title start as null despite their non-nullable types, and the result fields
        /// start at zero, until SetXml or a caller assigns them; the initialized fields below keep
        /// their defaults whenever the loaded XML lacks their element.
        /// </summary>
        private string _id;
        private string _title;
        private BitmapImage? _logo;
        private string? _certificateTitle;
        private string? _candidate;
        private TimeSpan _startTime;
        private ExamStatuses _status;
        private string? _text;
        private int _resultWPM;
        private int _resultAccuracy;
        private string _language = "en";
        private int _duration = 90;
        private int _wpm = 50;
        private int _accuracy = 90;
        private bool _certificate = true;
        private string _format = "PNG";
        private bool _photoRequired = true;

        /// <summary>
        /// SetXml reads these back by name with a case-sensitive Enum.Parse, so renaming a member
        /// makes files that hold the old name throw on load.
        /// </summary>
        public enum ExamStatuses
        {
            None,
            Started,
            Finished
        }

        public Exam()
        {
        }

        public Exam(string path)
        {
        }

        public string Id
        {
            get => _id;
            set => _id = value;
        }

        public string Title
        {
            get => _title;
            set => _title = value;
        }

        public string Language
        {
            get => _language;
            set => _language = value;
        }

        public int Duration
        {
            get => _duration;
            set => _duration = value;
        }

        public int WPM
        {
            get => _wpm;
            set => _wpm = value;
        }

        public int Accuracy
        {
            get => _accuracy;
            set => _accuracy = value;
        }

        public bool Certificate
        {
            get => _certificate;
            set => _certificate = value;
        }

        public string? CertificateTitle
        {
            get => _certificateTitle;
            set => _certificateTitle = value;
        }

        public bool PhotoRequired
        {
            get => _photoRequired;
            set => _photoRequired = value;
        }

        public BitmapImage? Logo
        {
            get => _logo;
            set => _logo = value;
        }

        public string Format
        {
            get => _format;
            set => _format = value;
        }

        public string? Candidate
        {
            get => _candidate;
            set => _candidate = value;
        }

        public TimeSpan StartTime
        {
            get => _startTime;
            set => _startTime = value;
        }

        public int ResultWPM
        {
            get => _resultWPM;
            set => _resultWPM = value;
        }

        public int ResultAccuracy
        {
            get => _resultAccuracy;
            set => _resultAccuracy = value;
        }

        public ExamStatuses Status
        {
            get => _status;
            set => _status = value;
        }

        public string? Text
        {
            get => _text;
            set => _text = value;
        }

        /// <summary>
        /// A missing file leaves every property as it was. Malformed XML makes XmlDocument.Load
        /// throw, and parse errors from SetXml also reach the caller.
        /// </summary>
        public void Load(string path)
        {
            if (!File.Exists(path))
                return;

            XmlDocument xml = new();
            xml.Load(path);
            SetXml(xml);
        }

        public void Save(string path)
        {
            GetXml().Save(path);
        }

        /// <summary>
        /// Matches only direct children of the root by exact, case-sensitive name. Unknown elements
        /// are skipped, and a repeated element overwrites the earlier value, so the last one wins.
        /// Properties without an element keep their current values. A missing or empty root returns
        /// with nothing changed.
        /// </summary>
        public void SetXml(XmlDocument xmlDociment)
        {
            XmlNode? xmlRoot = xmlDociment.SelectSingleNode("exam");
            if (xmlRoot == null || !xmlRoot.HasChildNodes)
                return;

            foreach (XmlNode childNode in xmlRoot.ChildNodes)
            {
                // int.Parse throws on empty or non-numeric text, ending the loop part way with
                // earlier elements already applied. bool.Parse for certificate accepts "True" or
                // "false" in any case but throws on anything else.
                if (childNode.Name == "id")
                    Id = childNode.InnerText;
                else if (childNode.Name == "title")
                    Title = childNode.InnerText;
                else if (childNode.Name == "language")
                    Language = childNode.InnerText;
                else if (childNode.Name == "duration")
                    Duration = int.Parse(childNode.InnerText);
                else if (childNode.Name == "wpm")
                    WPM = int.Parse(childNode.InnerText);
                else if (childNode.Name == "accuracy")
                    Accuracy = int.Parse(childNode.InnerText);
                else if (childNode.Name == "certificate")
                    Certificate = bool.Parse(childNode.InnerText);
                else if (childNode.Name == "certificate_title")
                    CertificateTitle = childNode.InnerText;
                else if (childNode.Name == "photo_required")
                {
                    // Unlike certificate, this never throws: any text other than "true" in any
                    // case gives false. GetXml writes "True" or "False", which ToLower turns into
                    // a match or a miss.
                    if (childNode.InnerText.ToLower() == "true")
                        PhotoRequired = true;
                    else
                        PhotoRequired = false;
                }
                else if (childNode.Name == "text")
                    Text = childNode.InnerText;
                else if (childNode.Name == "candidate")
                    Candidate = childNode.InnerText;
                else if (childNode.Name == "status")
                    Status = (ExamStatuses)Enum.Parse(typeof(ExamStatuses), childNode.InnerText);
                else if (childNode.Name == "reasult_wpm")
                    ResultWPM = int.Parse(childNode.InnerText);
                else if (childNode.Name == "reasult_accuracy")
                    ResultAccuracy = int.Parse(childNode.InnerText);
                else if (childNode.Name == "logo")
                {
                    // Format is set before decoding, so it becomes "BMP" even when decoding
                    // throws. Invalid base64 or unreadable image bytes are passed to LogUtils.Log,
                    // and Logo keeps its previous value.
                    try
                    {
                        var base64 = childNode.InnerText;
                        Format = "BMP";
                        Logo = Base64ToImage(base64);
                    }
                    catch (Exception ex)
                    {
                        LogUtils.Log(ex);
                    }
                }
            }
        }

        /// <summary>
        /// Builds a fresh document on each call, with an XML declaration followed by an "exam" root
        /// holding one child per property. The child order is fixed, but SetXml matches by name and
        /// does not depend on it.
        /// </summary>
        public XmlDocument GetXml()
        {
            XmlDocument xml = new();
            XmlDeclaration xmldecl = xml.CreateXmlDeclaration("1.0", "UTF-8", null);
            // A new document has no root yet, so DocumentElement is null and InsertBefore appends
            // the declaration; the root appended next then follows it.
            XmlElement root = xml.DocumentElement;
            xml.InsertBefore(xmldecl, root);

            var examNode = xml.CreateElement("exam");
            xml.AppendChild(examNode);

            XmlElement idNode = xml.CreateElement("id");
            idNode.InnerText = Id;
            examNode.AppendChild(idNode);

            XmlElement titleNode = xml.CreateElement("title");
            titleNode.InnerText = Title;
            examNode.AppendChild(titleNode);

            XmlElement languageNode = xml.CreateElement("language");
            languageNode.InnerText = Language;
            examNode.AppendChild(languageNode);

            XmlElement durationNode = xml.CreateElement("duration");
            durationNode.InnerText = Duration.ToString();
            examNode.AppendChild(durationNode);

            XmlElement wpmNode = xml.CreateElement("wpm");
            wpmNode.InnerText = WPM.ToString();
            examNode.AppendChild(wpmNode);

            XmlElement accuracyNode = xml.CreateElement("accuracy");
            accuracyNode.InnerText = Accuracy.ToString();
            examNode.AppendChild(accuracyNode);

            XmlElement certificateNode = xml.CreateElement("certificate");
            certificateNode.InnerText = Certificate.ToString();
            examNode.AppendChild(certificateNode);

            XmlElement certificateTitleNode = xml.CreateElement("certificate_title");
            certificateTitleNode.InnerText = CertificateTitle;
            examNode.AppendChild(certificateTitleNode);

            XmlElement photorequiredNode = xml.CreateElement("photo_required");
            photorequiredNode.InnerText = PhotoRequired.ToString();
            examNode.AppendChild(photorequiredNode);

            XmlElement textNode = xml.CreateElement("text");
            textNode.InnerText = Text;
            examNode.AppendChild(textNode);

            XmlElement candidateNode = xml.CreateElement("candidate");
            candidateNode.InnerText = Candidate;
            examNode.AppendChild(candidateNode);

            XmlElement statusNode = xml.CreateElement("status");
            statusNode.InnerText = Status.ToString();
            examNode.AppendChild(statusNode);

            XmlElement reasultWPMNode = xml.CreateElement("reasult_wpm");
            reasultWPMNode.InnerText = ResultWPM.ToString();
            examNode.AppendChild(reasultWPMNode);

            XmlElement reasultAccuracyNode = xml.CreateElement("reasult_accuracy");
            reasultAccuracyNode.InnerText = ResultAccuracy.ToString();
            examNode.AppendChild(reasultAccuracyNode);

            // The null-forgiving operator only silences the compiler warning. A null Logo still
            // reaches ImageToBase64, whose null check produces an empty logo element.
            XmlElement logoNode = xml.CreateElement("logo");
            logoNode.InnerText = ImageToBase64(Logo!);
            examNode.AppendChild(logoNode);

            return xml;
        }

        /// <summary>
        /// Always produces PNG bytes, whatever the source format. It wraps the image in one
        /// BitmapFrame, saves the encoder into an in-memory stream, and base64-encodes the stream's
        /// bytes; null gives an empty string.
        /// </summary>
        public string ImageToBase64(BitmapSource bitmap)
        {
            if (bitmap == null) return "";
            PngBitmapEncoder encoder = new();
            BitmapFrame frame = BitmapFrame.Create(bitmap);
            encoder.Frames.Add(frame);

            using MemoryStream stream = new();
            encoder.Save(stream);
            return Convert.ToBase64String(stream.ToArray());
        }

        /// <summary>
        /// Convert.FromBase64String throws FormatException on text that is not valid base64.
        /// StreamSource is set between BeginInit and EndInit because BitmapImage accepts source
        /// properties only during initialization.
        /// </summary>
        public BitmapImage Base64ToImage(string base64)
        {
            byte[] bytes = Convert.FromBase64String(base64);
            BitmapImage img = new();
            img.BeginInit();
            img.StreamSource = new MemoryStream(bytes);
            img.EndInit();
            return img;
        }
    }
}
