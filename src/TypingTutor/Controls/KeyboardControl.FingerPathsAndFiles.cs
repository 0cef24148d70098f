/*
 * Builds the hand overlay drawn over the keyboard, and loads, validates, saves and exports
 * keyboard definitions as XML files. The overlay is rebuilt in HandsPanel from finger path and
 * image fields that are reused on every call. Those fields keep whatever Fill, Stroke and Source
 * values were last assigned to them. Files sit in a "Keyboards" folder under either the
 * application path or the application data path, chosen by KeyboardType. IsNew and IsChanged
 * follow the editing state: New, Edit, Load, LoadFrom and Save each set them. Validate reads IsNew
 * to decide whether a name clash with an existing file counts as an error.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace TypingTutor.Controls
{
    public partial class KeyboardControl : UserControl, INotifyPropertyChanged
    {
        // UI
        private void AddFingerPath()
        {
            // Rebuilds the overlay from scratch, so children from the previous preview mode are
            // removed before any branch adds its own. With None, the panel is simply left empty.
            HandsPanel.Children.Clear();

            if (FingersPreviewType == FingerPreviewTypes.None)
                return;

            // Cartoon adds only the ten filled finger shapes. The line paths get a brush and a
            // thickness of 2, but this branch does not add them to the panel.
            if (FingersPreviewType == FingerPreviewTypes.Cartoon)
            {
                _leftPinkyPath.Fill = _fingerBrush;
                _leftRingPath.Fill = _fingerBrush;
                _leftMiddlePath.Fill = _fingerBrush;
                _leftIndexPath.Fill = _fingerBrush;
                _leftThumbPath.Fill = _fingerBrush;
                _rightPinkyPath.Fill = _fingerBrush;
                _rightRingPath.Fill = _fingerBrush;
                _rightMiddlePath.Fill = _fingerBrush;
                _rightIndexPath.Fill = _fingerBrush;
                _rightThumbPath.Fill = _fingerBrush;

                _leftPinkyLinesPath.Stroke = _fingerLinesBrush;
                _leftPinkyLinesPath.StrokeThickness = 2;
                _leftRingLinesPath.Stroke = _fingerLinesBrush;
                _leftRingLinesPath.StrokeThickness = 2;
                _leftMiddleLinesPath.Stroke = _fingerLinesBrush;
                _leftMiddleLinesPath.StrokeThickness = 2;
                _leftIndexLinesPath.Stroke = _fingerLinesBrush;
                _leftIndexLinesPath.StrokeThickness = 2;
                _leftThumbLinesPath.Stroke = _fingerLinesBrush;
                _leftThumbLinesPath.StrokeThickness = 2;

                HandsPanel.Children.Add(_leftPinkyPath);
                HandsPanel.Children.Add(_leftRingPath);
                HandsPanel.Children.Add(_leftMiddlePath);
                HandsPanel.Children.Add(_leftIndexPath);
                HandsPanel.Children.Add(_leftThumbPath);
                HandsPanel.Children.Add(_rightPinkyPath);
                HandsPanel.Children.Add(_rightRingPath);
                HandsPanel.Children.Add(_rightMiddlePath);
                HandsPanel.Children.Add(_rightIndexPath);
                HandsPanel.Children.Add(_rightThumbPath);

                return;
            }

            // These three modes draw bitmaps instead of shapes. The file URIs start as the bone
            // images and are replaced below for XRay and Robot, so Skeleton is the mode that keeps
            // these first values.
            if (FingersPreviewType == FingerPreviewTypes.Skeleton
                || FingersPreviewType == FingerPreviewTypes.Robot
                || FingersPreviewType == FingerPreviewTypes.XRay)
            {
                Uri leftImageUri1 = new Uri(Path.Combine(ImagesDirectory, "FingerBoneLeftOne.png"));
                Uri leftImageUri2 = new Uri(Path.Combine(ImagesDirectory, "FingerBoneLeftTwo.png"));
                Uri leftImageUri3 = new Uri(Path.Combine(ImagesDirectory, "FingerBoneLeftThree.png"));

                Uri rightImageUri1 = new Uri(Path.Combine(ImagesDirectory, "FingerBoneRightOne.png"));
                Uri rightImageUri2 = new Uri(Path.Combine(ImagesDirectory, "FingerBoneRightTwo.png"));
                Uri rightImageUri3 = new Uri(Path.Combine(ImagesDirectory, "FingerBoneRightThree.png"));

                // XRay draws the finger shapes under the bitmaps. Each shape is filled with the
                // x-ray brush and loses its outline, and the shapes are added before the images so
                // the images render on top of them.
                if (FingersPreviewType == FingerPreviewTypes.XRay)
                {
                    _leftPinkyPath.Fill = _xrayBrush;
                    _leftRingPath.Fill = _xrayBrush;
                    _leftMiddlePath.Fill = _xrayBrush;
                    _leftIndexPath.Fill = _xrayBrush;
                    _leftThumbPath.Fill = _xrayBrush;
                    _rightPinkyPath.Fill = _xrayBrush;
                    _rightRingPath.Fill = _xrayBrush;
                    _rightMiddlePath.Fill = _xrayBrush;
                    _rightIndexPath.Fill = _xrayBrush;
                    _rightThumbPath.Fill = _xrayBrush;

                    _leftPinkyPath.Stroke = null;
                    _leftRingPath.Stroke = null;
                    _leftMiddlePath.Stroke = null;
                    _leftIndexPath.Stroke = null;
                    _leftThumbPath.Stroke = null;
                    _rightPinkyPath.Stroke = null;
                    _rightRingPath.Stroke = null;
                    _rightMiddlePath.Stroke = null;
                    _rightIndexPath.Stroke = null;
                    _rightThumbPath.Stroke = null;

                    HandsPanel.Children.Add(_leftPinkyPath);
                    HandsPanel.Children.Add(_leftRingPath);
                    HandsPanel.Children.Add(_leftMiddlePath);
                    HandsPanel.Children.Add(_leftIndexPath);
                    HandsPanel.Children.Add(_leftThumbPath);
                    HandsPanel.Children.Add(_rightPinkyPath);
                    HandsPanel.Children.Add(_rightRingPath);
                    HandsPanel.Children.Add(_rightMiddlePath);
                    HandsPanel.Children.Add(_rightIndexPath);
                    HandsPanel.Children.Add(_rightThumbPath);

                    leftImageUri1 = new Uri(Path.Combine(ImagesDirectory, "FingerXrayLeftOne.png"));
                    leftImageUri2 = new Uri(Path.Combine(ImagesDirectory, "FingerXrayLeftTwo.png"));
                    leftImageUri3 = new Uri(Path.Combine(ImagesDirectory, "FingerXrayLeftThree.png"));

                    rightImageUri1 = new Uri(Path.Combine(ImagesDirectory, "FingerXrayRightOne.png"));
                    rightImageUri2 = new Uri(Path.Combine(ImagesDirectory, "FingerXrayRightTwo.png"));
                    rightImageUri3 = new Uri(Path.Combine(ImagesDirectory, "FingerXrayRightThree.png"));
                }
                else if (FingersPreviewType == FingerPreviewTypes.Robot)
                {
                    // Robot uses the same three files for both hands, while the other two modes
                    // have separate left and right files.
                    leftImageUri1 = new Uri(Path.Combine(ImagesDirectory, "FingerRobotOne.png"));
                    leftImageUri2 = new Uri(Path.Combine(ImagesDirectory, "FingerRobotTwo.png"));
                    leftImageUri3 = new Uri(Path.Combine(ImagesDirectory, "FingerRobotThree.png"));

                    rightImageUri1 = new Uri(Path.Combine(ImagesDirectory, "FingerRobotOne.png"));
                    rightImageUri2 = new Uri(Path.Combine(ImagesDirectory, "FingerRobotTwo.png"));
                    rightImageUri3 = new Uri(Path.Combine(ImagesDirectory, "FingerRobotThree.png"));
                }

                // Only six bitmaps are created, one per image file per hand. Each one is then
                // shared as the Source of the matching image on all five fingers of that hand.
                BitmapImage leftBitmap1 = new BitmapImage(leftImageUri1);
                BitmapImage leftBitmap2 = new BitmapImage(leftImageUri2);
                BitmapImage leftBitmap3 = new BitmapImage(leftImageUri3);
                BitmapImage rightBitmap1 = new BitmapImage(rightImageUri1);
                BitmapImage rightBitmap2 = new BitmapImage(rightImageUri2);
                BitmapImage rightBitmap3 = new BitmapImage(rightImageUri3);

                // For every finger the numbering is crossed: image 3 shows file One, image 2 shows
                // file Two and image 1 shows file Three. They are added in that order, and in a
                // WPF panel later children draw over earlier ones with equal ZIndex, so image 1
                // (file Three) ends up on top.
                _leftPinkyImage3.Source = leftBitmap1;
                HandsPanel.Children.Add(_leftPinkyImage3);
                _leftPinkyImage2.Source = leftBitmap2;
                HandsPanel.Children.Add(_leftPinkyImage2);
                _leftPinkyImage1.Source = leftBitmap3;
                HandsPanel.Children.Add(_leftPinkyImage1);

                _leftRingImage3.Source = leftBitmap1;
                HandsPanel.Children.Add(_leftRingImage3);
                _leftRingImage2.Source = leftBitmap2;
                HandsPanel.Children.Add(_leftRingImage2);
                _leftRingImage1.Source = leftBitmap3;
                HandsPanel.Children.Add(_leftRingImage1);

                _leftMiddleImage3.Source = leftBitmap1;
                HandsPanel.Children.Add(_leftMiddleImage3);
                _leftMiddleImage2.Source = leftBitmap2;
                HandsPanel.Children.Add(_leftMiddleImage2);
                _leftMiddleImage1.Source = leftBitmap3;
                HandsPanel.Children.Add(_leftMiddleImage1);

                _leftIndexImage3.Source = leftBitmap1;
                HandsPanel.Children.Add(_leftIndexImage3);
                _leftIndexImage2.Source = leftBitmap2;
                HandsPanel.Children.Add(_leftIndexImage2);
                _leftIndexImage1.Source = leftBitmap3;
                HandsPanel.Children.Add(_leftIndexImage1);

                _leftThumbImage3.Source = leftBitmap1;
                HandsPanel.Children.Add(_leftThumbImage3);
                _leftThumbImage2.Source = leftBitmap2;
                HandsPanel.Children.Add(_leftThumbImage2);
                _leftThumbImage1.Source = leftBitmap3;
                HandsPanel.Children.Add(_leftThumbImage1);

                _rightPinkyImage3.Source = rightBitmap1;
                HandsPanel.Children.Add(_rightPinkyImage3);
                _rightPinkyImage2.Source = rightBitmap2;
                HandsPanel.Children.Add(_rightPinkyImage2);
                _rightPinkyImage1.Source = rightBitmap3;
                HandsPanel.Children.Add(_rightPinkyImage1);

                _rightRingImage3.Source = rightBitmap1;
                HandsPanel.Children.Add(_rightRingImage3);
                _rightRingImage2.Source = rightBitmap2;
                HandsPanel.Children.Add(_rightRingImage2);
                _rightRingImage1.Source = rightBitmap3;
                HandsPanel.Children.Add(_rightRingImage1);

                _rightMiddleImage3.Source = rightBitmap1;
                HandsPanel.Children.Add(_rightMiddleImage3);
                _rightMiddleImage2.Source = rightBitmap2;
                HandsPanel.Children.Add(_rightMiddleImage2);
                _rightMiddleImage1.Source = rightBitmap3;
                HandsPanel.Children.Add(_rightMiddleImage1);

                _rightIndexImage3.Source = rightBitmap1;
                HandsPanel.Children.Add(_rightIndexImage3);
                _rightIndexImage2.Source = rightBitmap2;
                HandsPanel.Children.Add(_rightIndexImage2);
                _rightIndexImage1.Source = rightBitmap3;
                HandsPanel.Children.Add(_rightIndexImage1);

                _rightThumbImage3.Source = rightBitmap1;
                HandsPanel.Children.Add(_rightThumbImage3);
                _rightThumbImage2.Source = rightBitmap2;
                HandsPanel.Children.Add(_rightThumbImage2);
                _rightThumbImage1.Source = rightBitmap3;
                HandsPanel.Children.Add(_rightThumbImage1);

                return;
            }

            // Outline clears the fill so only the shapes' strokes can show. This branch does not
            // assign Stroke, so each path keeps whatever stroke it had before.
            if (FingersPreviewType == FingerPreviewTypes.Outline)
            {
                _leftPinkyPath.Fill = null;
                _leftRingPath.Fill = null;
                _leftMiddlePath.Fill = null;
                _leftIndexPath.Fill = null;
                _leftThumbPath.Fill = null;
                _rightPinkyPath.Fill = null;
                _rightRingPath.Fill = null;
                _rightMiddlePath.Fill = null;
                _rightIndexPath.Fill = null;
                _rightThumbPath.Fill = null;

                HandsPanel.Children.Add(_leftPinkyPath);
                HandsPanel.Children.Add(_leftRingPath);
                HandsPanel.Children.Add(_leftMiddlePath);
                HandsPanel.Children.Add(_leftIndexPath);
                HandsPanel.Children.Add(_leftThumbPath);
                HandsPanel.Children.Add(_rightPinkyPath);
                HandsPanel.Children.Add(_rightRingPath);
                HandsPanel.Children.Add(_rightMiddlePath);
                HandsPanel.Children.Add(_rightIndexPath);
                HandsPanel.Children.Add(_rightThumbPath);
                return;
            }

            // Any mode not handled above gets this layout. Every filled finger is added and
            // followed straight away by its line path, so each finger's lines draw over its own
            // fill and under the next finger.
            _leftPinkyPath.Fill = _fingerBrush;
            _leftRingPath.Fill = _fingerBrush;
            _leftMiddlePath.Fill = _fingerBrush;
            _leftIndexPath.Fill = _fingerBrush;
            _leftThumbPath.Fill = _fingerBrush;
            _rightPinkyPath.Fill = _fingerBrush;
            _rightRingPath.Fill = _fingerBrush;
            _rightMiddlePath.Fill = _fingerBrush;
            _rightIndexPath.Fill = _fingerBrush;
            _rightThumbPath.Fill = _fingerBrush;

            HandsPanel.Children.Add(_leftPinkyPath);
            HandsPanel.Children.Add(_leftPinkyLinesPath);
            HandsPanel.Children.Add(_leftRingPath);
            HandsPanel.Children.Add(_leftRingLinesPath);
            HandsPanel.Children.Add(_leftMiddlePath);
            HandsPanel.Children.Add(_leftMiddleLinesPath);
            HandsPanel.Children.Add(_leftIndexPath);
            HandsPanel.Children.Add(_leftIndexLinesPath);
            HandsPanel.Children.Add(_leftThumbPath);
            HandsPanel.Children.Add(_leftThumbLinesPath);
            HandsPanel.Children.Add(_rightPinkyPath);
            HandsPanel.Children.Add(_rightPinkyLinesPath);
            HandsPanel.Children.Add(_rightRingPath);
            HandsPanel.Children.Add(_rightRingLinesPath);
            HandsPanel.Children.Add(_rightMiddlePath);
            HandsPanel.Children.Add(_rightMiddleLinesPath);
            HandsPanel.Children.Add(_rightIndexPath);
            HandsPanel.Children.Add(_rightIndexLinesPath);
            HandsPanel.Children.Add(_rightThumbPath);
            HandsPanel.Children.Add(_rightThumbLinesPath);
        }

        /// <summary>
        /// An empty property name is the usual INotifyPropertyChanged signal that all properties of
        /// the object may have changed.
        /// </summary>
        private void OnPropertyChanged(string propertyName = "")
        {
            try
            {
                // An exception thrown by any subscriber is caught and written to the console, so a
                // failing binding handler does not reach the code that changed the property.
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex);
            }
        }

        // User actions
        public void New()
        {
            // Starts a new keyboard by clearing all data. It is then marked as new and unmodified,
            // so the next Validate checks that its name is not already taken.
            ClearAll();
            IsNew = true;
            IsChanged = false;
        }

        public void Edit()
        {
            // Keeps the currently loaded data and treats it as an existing keyboard, so Validate
            // skips the duplicate-name check.
            IsNew = false;
            IsChanged = false;
        }

        public void ClearAll()
        {
            // Resets the name, local name, language and type, with the type falling back to User.
            // It then clears the character and key data.
            LocalName = string.Empty;
            KeyboardName = string.Empty;
            KeyboardLanguage = string.Empty;
            KeyboardType = KeyboardTypes.User;
            ClearChars();
            ClearAllKeys();
        }

        internal bool IsExists(string name)
        {
            // The application folder is checked first and the application data folder second. A
            // file with this name in either place counts as existing, whatever KeyboardType is.
            // For example, "Test" is looked up as Keyboards/Test.keyboard under each root.
            string path = Path.Combine(Utils.FileUtils.GetAppPath(), "Keyboards", name + ".keyboard");
            if (File.Exists(path))
                return true;

            path = Path.Combine(Utils.FileUtils.GetAppDataPath(), "Keyboards", name + ".keyboard");

            if (File.Exists(path))
                return true;

            return false;
        }

        public void Load(string path)
        {
            // A null or empty path leaves the current data and flags unchanged. Any other path is
            // read by XmlDocument.Load, which throws if the file is missing or is not well-formed
            // XML.
            if (string.IsNullOrEmpty(path))
                return;

            // Clears first so that nothing left from the previous keyboard stays behind when
            // SetXml applies the file. After loading, the keyboard is an existing, unmodified one.
            ClearAll();
            LoadXml(path);

            IsNew = false;
            IsChanged = false;
        }

        public void LoadFrom(string keysboardPath)
        {
            // A path that is empty or does not point to a file returns without doing anything, so
            // no exception is raised here.
            if (string.IsNullOrEmpty(keysboardPath) || !File.Exists(keysboardPath))
                return;

            // Unlike Load, the data is not cleared before SetXml runs. The result is then marked
            // new, so it can be saved under a new name, and Validate checks that name against
            // existing files.
            LoadXml(keysboardPath);

            IsNew = true;
        }

        public void LoadXml(string keyboardPath)
        {
            // XmlDocument.Load throws on a missing or malformed file, and the exception passes to
            // the caller. SetXml receives the fully parsed document.
            var xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.Load(keyboardPath);
            SetXml(xmlDoc);
        }

        public string Validate()
        {
            // Messages are added up rather than returned on the first failure. An empty result
            // means the keyboard is valid, and each failing check adds a localized line, with the
            // string after the key used as the fallback text.
            var message = string.Empty;

            if (string.IsNullOrEmpty(KeyboardName))
                message += Utils.AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;

            // Path.GetInvalidFileNameChars includes path separators, and on Windows characters
            // such as ':' too. A name like "a:b" therefore adds the invalid-name message there,
            // because the name becomes part of a file name.
            if (KeyboardName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
                message += Utils.AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;
            else if (KeyboardName.IndexOf("\\") >= 0 && KeyboardName.IndexOf("/") >= 0)
                message += Utils.AppUtils.GetLocalString("StrInvalidName", "Invalid name") + Environment.NewLine;

            // The clash check only runs for new keyboards, so saving an edited keyboard over its
            // own file is not reported.
            if (IsNew && IsExists(KeyboardName))
                message += Utils.AppUtils.GetLocalString("StrKeyboard", "Keyboard") + " " + Utils.AppUtils.GetLocalString("StrAlreadyExists", "already exists") + Environment.NewLine;

            // This is the last check, and its message gets no trailing newline.
            if (string.IsNullOrEmpty(KeyboardLanguage))
                message += Utils.AppUtils.GetLocalString("StrLanguage", "Language") + " " + Utils.AppUtils.GetLocalString("StrInvalid", "inavalid");

            return message;
        }

        internal string GetDirectoryPath()
        {
            // System keyboards are kept under the application path; every other type goes under
            // the application data path.
            string path;

            if (KeyboardType == KeyboardTypes.System)
                path = Utils.FileUtils.GetAppPath();
            else
                path = Utils.FileUtils.GetAppDataPath();

            string keyboardPath = Path.Combine(path, "Keyboards");

            // The folder is created when missing, so Save can write into it straight away on first
            // use.
            if (!Directory.Exists(keyboardPath))
                Directory.CreateDirectory(keyboardPath);

            return keyboardPath;
        }

        internal string GetPath()
        {
            // Builds the file name from the keyboard's name. For example, a user keyboard named
            // "Dvorak" maps to Keyboards/Dvorak.keyboard under the application data path.
            var path = Path.Combine(GetDirectoryPath(), KeyboardName + ".keyboard");
            return path;
        }

        internal void Save()
        {
            // GetPath may create the folder before GetXml builds the document. An existing file
            // with the same name is overwritten by XmlDocument.Save.
            var path = GetPath();
            var xmlDoc = GetXml();

            xmlDoc.Save(path);

            // Flags are reset only after the write succeeds; if Save throws, the keyboard stays
            // new or modified.
            IsNew = false;
            IsChanged = false;
        }

        internal void Export(string directoryPath)
        {
            // Writes the same XML as Save into a folder the caller chooses, without creating it.
            // IsNew and IsChanged are left unchanged, so exporting does not count as saving.
            System.Xml.XmlDocument xmlDoc = GetXml();
            string path = Path.Combine(directoryPath, KeyboardName + ".keyboard");
            xmlDoc.Save(path);
        }

        public void SetKeyColors()
        {
            // Recolors every key control from its finger assignment. With key colors turned off,
            // each call returns without changing anything.
            foreach (KeyControl keyControl in KeyControls.Values)
                SetKeyDefaultColor(keyControl);
        }
        
        public void SetKeyDefaultColor(KeyControl keyControl)
        {
            // Returning here also skips SetOrginalProperties, so the key's stored original
            // properties are not refreshed.
            if(!_showKeyColors)
                return;

            // Each finger gets its own background and foreground brush pair. A finger value that
            // matches none of these branches keeps its current colors but still records them as
            // the original.
            if (keyControl.Finger == Fingers.LeftPinky)
            {
                keyControl.KeyBackground = _leftPinkyBrush;
                keyControl.KeyForegroundBrush = _leftPinkyForeground;
            }
            else if (keyControl.Finger == Fingers.LeftRing)
            {
                keyControl.KeyBackground = _leftRingBrush;
                keyControl.KeyForegroundBrush = _leftRingForeground;
            }
            else if (keyControl.Finger == Fingers.LeftMiddle)
            {
                keyControl.KeyBackground = _leftMiddleBrush;
                keyControl.KeyForegroundBrush = _leftMiddleForeground;
            }
            else if (keyControl.Finger == Fingers.LeftIndex)
            {
                keyControl.KeyBackground = _leftIndexBrush;
                keyControl.KeyForegroundBrush = _leftIndexForeground;
            }
            else if (keyControl.Finger == Fingers.LeftThumb)
            {
                keyControl.KeyBackground = _leftIndexBrush;
                keyControl.KeyForegroundBrush = _leftIndexForeground;
            }
            else if (keyControl.Finger == Fingers.RightPinky)
            {
                keyControl.KeyBackground = _rightPinkyBrush;
                keyControl.KeyForegroundBrush = _rightPinkyForeground;
            }
            else if (keyControl.Finger == Fingers.RightRing)
            {
                keyControl.KeyBackground = _rightRingBrush;
                keyControl.KeyForegroundBrush = _rightRingForeground;
            }
            else if (keyControl.Finger == Fingers.RightMiddle)
            {
                keyControl.KeyBackground = _rightMiddleBrush;
                keyControl.KeyForegroundBrush = _rightMiddleForeground;
            }
            else if (keyControl.Finger == Fingers.RightIndex)
            {
                keyControl.KeyBackground = _rightIndexBrush;
                keyControl.KeyForegroundBrush = _rightIndexForeground;
            }
            else if (keyControl.Finger == Fingers.RightThumb)
            {
                keyControl.KeyBackground = _rightThumbBrush;
                keyControl.KeyForegroundBrush = _rightThumbForeground;
            }

            // Stores the colors just applied as the key's original state.
            keyControl.SetOrginalProperties();
        }

        public void DrawFingers()
        {
            // Does nothing when the overlay is off. Otherwise each finger is drawn at its rest
            // key, always passing true.
            if (FingersPreviewType == FingerPreviewTypes.None)
                return;

            DrawLeftPinky(_leftPinkyRestKey, true);
            DrawRightPinky(_rightPinkyRestKey, true);
            DrawLeftRing(_leftRingRestKey, true);
            DrawRightRing(_rightRingRestKey, true);
            DrawLeftMiddle(_leftMiddleRestKey, true);
            DrawRightMiddle(_rightMiddleRestKey, true);
            DrawLeftIndex(_leftIndexRestKey, true);
            DrawRightIndex(_rightIndexRestKey, true);
            DrawLeftThumb(_leftThumbRestKey, true);
            DrawRightThumb(_leftThumbRestKey, true);
        }

        /// <summary>
        /// Formats a point as "x,y" for geometry text and clamps Y to the range 0 through the
        /// keyboard panel's ActualHeight; X is never clamped. For example, with a height of 200,
        /// (12.5, 250) becomes "12.5,200" and (3, -4) becomes "3,0".
        /// </summary>
        private string GetStr(System.Windows.Point p)
        {
            if (p.Y > KeyBoardPanel.ActualHeight)
                return p.X.ToString(CultureInfo.InvariantCulture) + "," + KeyBoardPanel.ActualHeight.ToString(CultureInfo.InvariantCulture);

            if (p.Y < 0)
                return p.X.ToString(CultureInfo.InvariantCulture) + "," + 0D.ToString(CultureInfo.InvariantCulture);

            return p.X.ToString(CultureInfo.InvariantCulture) + "," + p.Y.ToString(CultureInfo.InvariantCulture);
        }

        private string GetStr(double x, double y)
        {
            // Convenience overload that wraps the coordinates in a Point, so the same clamping and
            // formatting apply.
            return GetStr(new System.Windows.Point(x, y));
        }
    }
}
