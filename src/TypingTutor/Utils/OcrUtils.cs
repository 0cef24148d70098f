/*
 * Runs Windows OCR on an image file and keeps the recognized lines, with their word and line
 * boxes, for later display. Extract first clears the previous result and decodes the file twice:
 * into a SoftwareBitmap for the recognizer and into a frozen WPF BitmapImage for the UI. It then
 * checks the size limit, creates an engine for the requested language tag, and turns each
 * recognized line into an OcrLineItem. Failures are reported only through Error, so an empty Error
 * after Extract completes means OCR ran, although OcrItems can still be empty. Results live in
 * instance state, so one instance holds one image's result at a time.
 */
using TypingTutor.Utils;
using System;
using System.IO;
using System.Linq;
using System.Windows.Media.Imaging;
using System.Threading.Tasks;
using System.Collections.Generic;
using Windows.Globalization;
using Windows.Graphics.Imaging;
using Windows.Media.Ocr;
using System.Windows;

namespace TypingTutor.Utils
{
    public class OcrUtils
    {
        /// <summary>
        /// Each Extract empties and refills this list, and OcrItems exposes this same list, not a
        /// copy.
        /// </summary>
        private List<OcrLineItem> _ocrItems = new();

        private SoftwareBitmap _bitmap;

        private BitmapImage _bitmapImage;

        public SoftwareBitmap BitMap
        {
            get { return _bitmap; }
        }

        public BitmapImage BitmapImage
        {
            get { return _bitmapImage; }
        }

        public string Error { get; set; } = string.Empty;

        public List<OcrLineItem> OcrItems => _ocrItems;

        /// <summary>
        /// Rebuilt on every read by appending each line's text plus Environment.NewLine. For
        /// example, lines "ab" and "cd" give "ab", a newline, "cd" and a newline, and no items give
        /// an empty string.
        /// </summary>
        public string TextLines
        {
            get
            {
                var textLines = string.Empty;
                foreach (var item in OcrItems)
                {
                    textLines += item.Text + Environment.NewLine;
                }
                return textLines;
            }
        }

        /// <summary>
        /// Null until an OCR run sets it from the result, and Clear does not reset it.
        /// </summary>
        public double? TextAngle { get; set; }

        /// <summary>
        /// Available OCR languages
        /// </summary>
        public List<LanguageItem> GetOcrLanguages()
        {
            // Returns one entry for each recognizer language installed on the machine, with its
            // display name, native name and tag. The tag is the form Extract expects as
            // languageCode.
            var languages = new List<LanguageItem>();
            var availableLanguages = OcrEngine.AvailableRecognizerLanguages;
            foreach (var language in availableLanguages)
            {
                languages.Add(new LanguageItem(language.DisplayName, language.NativeName, language.LanguageTag));
            }
            return languages;
        }

        /// <summary>
        /// Load Image
        /// </summary>
        private async Task LoadImage(string filePath)
        {
            // FileShare.Read lets other readers open the file meanwhile. The stream is disposed
            // when this block ends, so the BitmapImage has to finish reading it first.
            using (var fileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                var decoder = await Windows.Graphics.Imaging.BitmapDecoder.CreateAsync(fileStream.AsRandomAccessStream());
                // Bgra8 with premultiplied alpha is the pixel layout that is passed straight to
                // RecognizeAsync.
                _bitmap = await decoder.GetSoftwareBitmapAsync(BitmapPixelFormat.Bgra8, BitmapAlphaMode.Premultiplied);

                _bitmapImage = new BitmapImage();
                _bitmapImage.BeginInit();
                // The decoder has already consumed the stream, so it is rewound before the WPF
                // image reads it again from the start.
                fileStream.Seek(0, SeekOrigin.Begin);
                _bitmapImage.StreamSource = fileStream;
                // OnLoad makes EndInit read all the pixels now, so the image stays valid after the
                // stream is disposed. Freeze then lets other threads use it.
                _bitmapImage.CacheOption = BitmapCacheOption.OnLoad;
                _bitmapImage.EndInit();
                _bitmapImage.Freeze();
            }
        }

        /// <summary>
        /// Extract
        /// </summary>
        public async Task Extract(string filePath, string languageCode)
        {
            try
            {
                // Resets Error, the items and the SoftwareBitmap. BitmapImage keeps the previous
                // image until LoadImage replaces it.
                Clear();

                // Load image
                await LoadImage(filePath);

                // If either side exceeds OcrEngine.MaxImageDimension, Extract stops here with
                // Error set and no OCR run, but the loaded images remain available.
                if (_bitmap.PixelWidth > OcrEngine.MaxImageDimension ||
                    _bitmap.PixelHeight > OcrEngine.MaxImageDimension)
                {
                    Error = string.Format("Bitmap dimensions ({0}x{1}) are too big for OCR.",
                        _bitmap.PixelWidth, _bitmap.PixelHeight) +
                        "Max image dimension is " + OcrEngine.MaxImageDimension + ".";

                    return;
                }

                OcrEngine ocrEngine = null;
                var language = new Language(languageCode);
                // Returns null when no recognizer for that language is installed, which leads to
                // the else branch below.
                ocrEngine = OcrEngine.TryCreateFromLanguage(language);

                var text = string.Empty;
                if (ocrEngine != null)
                {
                    OcrResult ocrResult = null;
                    // An exception from the recognizer is stored in Error and ends Extract,
                    // leaving OcrItems empty.
                    try
                    {
                        ocrResult = await ocrEngine.RecognizeAsync(_bitmap);
                    }
                    catch (Exception exp)
                    {
                        Error = exp.Message;
                        return;
                    }

                    if (ocrResult == null)
                    {
                        Error = "Unable to find text";
                        return;
                    }

                    TextAngle = ocrResult.TextAngle;
                    foreach (var line in ocrResult.Lines)
                    {
                        text += line.Text + Environment.NewLine;
                        // Unioning Rect.Empty with the first word yields that word's box, and each
                        // later Union grows it to cover every word. For example, boxes (0,0,10,5)
                        // and (12,0,8,5) give (0,0,20,5).
                        var rect = Rect.Empty;
                        var wordRects = new List<System.Windows.Rect>();
                        foreach (var word in line.Words)
                        {
                            var rc = new System.Windows.Rect()
                            {
                                X = word.BoundingRect.X,
                                Y = word.BoundingRect.Y,
                                Width = word.BoundingRect.Width,
                                Height = word.BoundingRect.Height
                            };
                            wordRects.Add(rc);
                            rect.Union(rc);
                        }
                        // IsVertical compares the sides of the union, so the 20x5 line above
                        // counts as horizontal and a box taller than it is wide counts as
                        // vertical.
                        var ocrItem = new OcrLineItem
                        {
                            IsVertical = rect.Height > rect.Width ? true : false,
                            LineRectangle = rect,
                            Text = line.Text,
                            Language = ocrEngine.RecognizerLanguage.DisplayName,
                            WordRectangles = wordRects
                        };
                        _ocrItems.Add(ocrItem);
                    }
                }
                else
                {
                    Error = "Selected language is not available.";
                }
            }
            catch(Exception exp)
            {
                // Any other exception, including one from opening or decoding the file, ends up
                // here, and only its message is kept.
                Error = exp.Message;
            }
        }

        /// <summary>
        /// Clear
        /// </summary>
        private void Clear()
        {
            Error = string.Empty;
            _ocrItems.Clear();
            _bitmap = null;
        }
    }

    /// <summary>
    /// Holds one recognized line: its text, the recognizer language's display name, the union of
    /// its word boxes, and each word box in recognition order.
    /// </summary>
    public class OcrLineItem
    {
        public string Text { get; set; }
        public Rect LineRectangle { get; set; }
        public bool IsVertical { get; set; }
        public string Language { get; set; }
        public List<Rect> WordRectangles { get; set; }
    }
}
