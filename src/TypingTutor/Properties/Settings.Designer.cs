//------------------------------------------------------------------------------
// Settings class of Properties/Settings.settings: user-scoped settings with their defaults.
//------------------------------------------------------------------------------

namespace TypingTutor.Properties {

    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get {
                return defaultInstance;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int ApplicationUsageCount {
            get {
                return ((int)(this["ApplicationUsageCount"]));
            }
            set {
                this["ApplicationUsageCount"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string ApplicationVersion {
            get {
                return ((string)(this["ApplicationVersion"]));
            }
            set {
                this["ApplicationVersion"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Instruction")]
        public string BlindFoldInstruction {
            get {
                return ((string)(this["BlindFoldInstruction"]));
            }
            set {
                this["BlindFoldInstruction"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool BlindfoldBackKey {
            get {
                return ((bool)(this["BlindfoldBackKey"]));
            }
            set {
                this["BlindfoldBackKey"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string BlindfoldCurrent {
            get {
                return ((string)(this["BlindfoldCurrent"]));
            }
            set {
                this["BlindfoldCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool BlindfoldErrorSound {
            get {
                return ((bool)(this["BlindfoldErrorSound"]));
            }
            set {
                this["BlindfoldErrorSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool BlindfoldErrorStay {
            get {
                return ((bool)(this["BlindfoldErrorStay"]));
            }
            set {
                this["BlindfoldErrorStay"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool BlindfoldTypeSound {
            get {
                return ((bool)(this["BlindfoldTypeSound"]));
            }
            set {
                this["BlindfoldTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool CourseDesignerVisible {
            get {
                return ((bool)(this["CourseDesignerVisible"]));
            }
            set {
                this["CourseDesignerVisible"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool DeleteLogo {
            get {
                return ((bool)(this["DeleteLogo"]));
            }
            set {
                this["DeleteLogo"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool ExamDesignerVisible {
            get {
                return ((bool)(this["ExamDesignerVisible"]));
            }
            set {
                this["ExamDesignerVisible"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool FocusSound {
            get {
                return ((bool)(this["FocusSound"]));
            }
            set {
                this["FocusSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string GamesCurrent {
            get {
                return ((string)(this["GamesCurrent"]));
            }
            set {
                this["GamesCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool GamesRuntimeMeasures {
            get {
                return ((bool)(this["GamesRuntimeMeasures"]));
            }
            set {
                this["GamesRuntimeMeasures"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool GamesTypeSound {
            get {
                return ((bool)(this["GamesTypeSound"]));
            }
            set {
                this["GamesTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("24")]
        public int GamesTypingFontSize {
            get {
                return ((int)(this["GamesTypingFontSize"]));
            }
            set {
                this["GamesTypingFontSize"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KeyboardDesignerVisible {
            get {
                return ((bool)(this["KeyboardDesignerVisible"]));
            }
            set {
                this["KeyboardDesignerVisible"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string KidsCurrent {
            get {
                return ((string)(this["KidsCurrent"]));
            }
            set {
                this["KidsCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsErrorSound {
            get {
                return ((bool)(this["KidsErrorSound"]));
            }
            set {
                this["KidsErrorSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool KidsErrorStay {
            get {
                return ((bool)(this["KidsErrorStay"]));
            }
            set {
                this["KidsErrorStay"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Cartoon")]
        public string KidsFingerPreviewType {
            get {
                return ((string)(this["KidsFingerPreviewType"]));
            }
            set {
                this["KidsFingerPreviewType"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsHands {
            get {
                return ((bool)(this["KidsHands"]));
            }
            set {
                this["KidsHands"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsKeyPreview {
            get {
                return ((bool)(this["KidsKeyPreview"]));
            }
            set {
                this["KidsKeyPreview"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsKeyboardColors {
            get {
                return ((bool)(this["KidsKeyboardColors"]));
            }
            set {
                this["KidsKeyboardColors"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsKeyboardFingerLines {
            get {
                return ((bool)(this["KidsKeyboardFingerLines"]));
            }
            set {
                this["KidsKeyboardFingerLines"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsRuntimeMeasures {
            get {
                return ((bool)(this["KidsRuntimeMeasures"]));
            }
            set {
                this["KidsRuntimeMeasures"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsSpeakWord {
            get {
                return ((bool)(this["KidsSpeakWord"]));
            }
            set {
                this["KidsSpeakWord"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsSpeech {
            get {
                return ((bool)(this["KidsSpeech"]));
            }
            set {
                this["KidsSpeech"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool KidsTextEditable {
            get {
                return ((bool)(this["KidsTextEditable"]));
            }
            set {
                this["KidsTextEditable"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsTypeInstruct {
            get {
                return ((bool)(this["KidsTypeInstruct"]));
            }
            set {
                this["KidsTypeInstruct"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool KidsTypeSound {
            get {
                return ((bool)(this["KidsTypeSound"]));
            }
            set {
                this["KidsTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("English")]
        public string Language {
            get {
                return ((string)(this["Language"]));
            }
            set {
                this["Language"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonAudio {
            get {
                return ((bool)(this["LessonAudio"]));
            }
            set {
                this["LessonAudio"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonBackKey {
            get {
                return ((bool)(this["LessonBackKey"]));
            }
            set {
                this["LessonBackKey"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LessonCurrent {
            get {
                return ((string)(this["LessonCurrent"]));
            }
            set {
                this["LessonCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonErrorSound {
            get {
                return ((bool)(this["LessonErrorSound"]));
            }
            set {
                this["LessonErrorSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool LessonErrorStay {
            get {
                return ((bool)(this["LessonErrorStay"]));
            }
            set {
                this["LessonErrorStay"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Default")]
        public string LessonFingerPreviewType {
            get {
                return ((string)(this["LessonFingerPreviewType"]));
            }
            set {
                this["LessonFingerPreviewType"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonKeyPreview {
            get {
                return ((bool)(this["LessonKeyPreview"]));
            }
            set {
                this["LessonKeyPreview"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonKeyboardColors {
            get {
                return ((bool)(this["LessonKeyboardColors"]));
            }
            set {
                this["LessonKeyboardColors"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonKeyboardFingerLines {
            get {
                return ((bool)(this["LessonKeyboardFingerLines"]));
            }
            set {
                this["LessonKeyboardFingerLines"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("On Complete")]
        public string LessonMoveNext {
            get {
                return ((string)(this["LessonMoveNext"]));
            }
            set {
                this["LessonMoveNext"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonSpeech {
            get {
                return ((bool)(this["LessonSpeech"]));
            }
            set {
                this["LessonSpeech"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool LessonTextEditable {
            get {
                return ((bool)(this["LessonTextEditable"]));
            }
            set {
                this["LessonTextEditable"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonTypeInstruct {
            get {
                return ((bool)(this["LessonTypeInstruct"]));
            }
            set {
                this["LessonTypeInstruct"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonTypeSound {
            get {
                return ((bool)(this["LessonTypeSound"]));
            }
            set {
                this["LessonTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LessonVideo {
            get {
                return ((bool)(this["LessonVideo"]));
            }
            set {
                this["LessonVideo"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LogoText {
            get {
                return ((string)(this["LogoText"]));
            }
            set {
                this["LogoText"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public double MainWindowHeight {
            get {
                return ((double)(this["MainWindowHeight"]));
            }
            set {
                this["MainWindowHeight"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("-1")]
        public double MainWindowLeft {
            get {
                return ((double)(this["MainWindowLeft"]));
            }
            set {
                this["MainWindowLeft"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("-1")]
        public double MainWindowTop {
            get {
                return ((double)(this["MainWindowTop"]));
            }
            set {
                this["MainWindowTop"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public double MainWindowWidth {
            get {
                return ((double)(this["MainWindowWidth"]));
            }
            set {
                this["MainWindowWidth"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string NumericCurrent {
            get {
                return ((string)(this["NumericCurrent"]));
            }
            set {
                this["NumericCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool NumericErrorSound {
            get {
                return ((bool)(this["NumericErrorSound"]));
            }
            set {
                this["NumericErrorSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool NumericErrorStay {
            get {
                return ((bool)(this["NumericErrorStay"]));
            }
            set {
                this["NumericErrorStay"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Numeric Keypad")]
        public string NumericKeyboard {
            get {
                return ((string)(this["NumericKeyboard"]));
            }
            set {
                this["NumericKeyboard"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("90")]
        public int NumericMinAccuracy {
            get {
                return ((int)(this["NumericMinAccuracy"]));
            }
            set {
                this["NumericMinAccuracy"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("10")]
        public int NumericMinWPM {
            get {
                return ((int)(this["NumericMinWPM"]));
            }
            set {
                this["NumericMinWPM"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("On Complete")]
        public string NumericMoveNext {
            get {
                return ((string)(this["NumericMoveNext"]));
            }
            set {
                this["NumericMoveNext"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public int NumericRepeatCount {
            get {
                return ((int)(this["NumericRepeatCount"]));
            }
            set {
                this["NumericRepeatCount"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool NumericRuntimeMeasures {
            get {
                return ((bool)(this["NumericRuntimeMeasures"]));
            }
            set {
                this["NumericRuntimeMeasures"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool NumericSpeech {
            get {
                return ((bool)(this["NumericSpeech"]));
            }
            set {
                this["NumericSpeech"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool NumericTextEditable {
            get {
                return ((bool)(this["NumericTextEditable"]));
            }
            set {
                this["NumericTextEditable"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool NumericTypeSound {
            get {
                return ((bool)(this["NumericTypeSound"]));
            }
            set {
                this["NumericTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeBackKey {
            get {
                return ((bool)(this["PracticeBackKey"]));
            }
            set {
                this["PracticeBackKey"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string PracticeCurrent {
            get {
                return ((string)(this["PracticeCurrent"]));
            }
            set {
                this["PracticeCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeErrorSound {
            get {
                return ((bool)(this["PracticeErrorSound"]));
            }
            set {
                this["PracticeErrorSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool PracticeErrorStay {
            get {
                return ((bool)(this["PracticeErrorStay"]));
            }
            set {
                this["PracticeErrorStay"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Default")]
        public string PracticeFingerPreviewType {
            get {
                return ((string)(this["PracticeFingerPreviewType"]));
            }
            set {
                this["PracticeFingerPreviewType"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeHands {
            get {
                return ((bool)(this["PracticeHands"]));
            }
            set {
                this["PracticeHands"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeKeyPreview {
            get {
                return ((bool)(this["PracticeKeyPreview"]));
            }
            set {
                this["PracticeKeyPreview"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeKeyboardColors {
            get {
                return ((bool)(this["PracticeKeyboardColors"]));
            }
            set {
                this["PracticeKeyboardColors"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeKeyboardFingerLines {
            get {
                return ((bool)(this["PracticeKeyboardFingerLines"]));
            }
            set {
                this["PracticeKeyboardFingerLines"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("90")]
        public int PracticeMinAccuracy {
            get {
                return ((int)(this["PracticeMinAccuracy"]));
            }
            set {
                this["PracticeMinAccuracy"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("10")]
        public int PracticeMinWPM {
            get {
                return ((int)(this["PracticeMinWPM"]));
            }
            set {
                this["PracticeMinWPM"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("On Complete")]
        public string PracticeMoveNext {
            get {
                return ((string)(this["PracticeMoveNext"]));
            }
            set {
                this["PracticeMoveNext"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public int PracticeRepeatCount {
            get {
                return ((int)(this["PracticeRepeatCount"]));
            }
            set {
                this["PracticeRepeatCount"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeRuntimeMeasures {
            get {
                return ((bool)(this["PracticeRuntimeMeasures"]));
            }
            set {
                this["PracticeRuntimeMeasures"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeSpeech {
            get {
                return ((bool)(this["PracticeSpeech"]));
            }
            set {
                this["PracticeSpeech"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool PracticeTextEditable {
            get {
                return ((bool)(this["PracticeTextEditable"]));
            }
            set {
                this["PracticeTextEditable"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("24")]
        public double PracticeTextFontSize {
            get {
                return ((double)(this["PracticeTextFontSize"]));
            }
            set {
                this["PracticeTextFontSize"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeTypeInstruct {
            get {
                return ((bool)(this["PracticeTypeInstruct"]));
            }
            set {
                this["PracticeTypeInstruct"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool PracticeTypeSound {
            get {
                return ((bool)(this["PracticeTypeSound"]));
            }
            set {
                this["PracticeTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("24")]
        public double PracticeTypingFontSize {
            get {
                return ((double)(this["PracticeTypingFontSize"]));
            }
            set {
                this["PracticeTypingFontSize"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int ReviewWindowOpenCount {
            get {
                return ((int)(this["ReviewWindowOpenCount"]));
            }
            set {
                this["ReviewWindowOpenCount"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("English Qwerty")]
        public string SelectedCourse {
            get {
                return ((string)(this["SelectedCourse"]));
            }
            set {
                this["SelectedCourse"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("English US Qwerty")]
        public string SelectedKeyboard {
            get {
                return ((string)(this["SelectedKeyboard"]));
            }
            set {
                this["SelectedKeyboard"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SelectedSection {
            get {
                return ((string)(this["SelectedSection"]));
            }
            set {
                this["SelectedSection"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Original Lavendar")]
        public string SelectedTheme {
            get {
                return ((string)(this["SelectedTheme"]));
            }
            set {
                this["SelectedTheme"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SelectedUser {
            get {
                return ((string)(this["SelectedUser"]));
            }
            set {
                this["SelectedUser"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool ShowReviewWindow {
            get {
                return ((bool)(this["ShowReviewWindow"]));
            }
            set {
                this["ShowReviewWindow"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool ShowWelcomeAtStartup {
            get {
                return ((bool)(this["ShowWelcomeAtStartup"]));
            }
            set {
                this["ShowWelcomeAtStartup"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string TestsCurrent {
            get {
                return ((string)(this["TestsCurrent"]));
            }
            set {
                this["TestsCurrent"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TestsErrorSound {
            get {
                return ((bool)(this["TestsErrorSound"]));
            }
            set {
                this["TestsErrorSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("90")]
        public int TestsMinAccuracy {
            get {
                return ((int)(this["TestsMinAccuracy"]));
            }
            set {
                this["TestsMinAccuracy"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("20")]
        public int TestsMinWPM {
            get {
                return ((int)(this["TestsMinWPM"]));
            }
            set {
                this["TestsMinWPM"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("On Complete")]
        public string TestsMoveNext {
            get {
                return ((string)(this["TestsMoveNext"]));
            }
            set {
                this["TestsMoveNext"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public int TestsRepeatCount {
            get {
                return ((int)(this["TestsRepeatCount"]));
            }
            set {
                this["TestsRepeatCount"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TestsRuntimeMeasures {
            get {
                return ((bool)(this["TestsRuntimeMeasures"]));
            }
            set {
                this["TestsRuntimeMeasures"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool TestsSpeech {
            get {
                return ((bool)(this["TestsSpeech"]));
            }
            set {
                this["TestsSpeech"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool TestsTextEditable {
            get {
                return ((bool)(this["TestsTextEditable"]));
            }
            set {
                this["TestsTextEditable"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TestsTypeSound {
            get {
                return ((bool)(this["TestsTypeSound"]));
            }
            set {
                this["TestsTypeSound"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TypewriterArrows {
            get {
                return ((bool)(this["TypewriterArrows"]));
            }
            set {
                this["TypewriterArrows"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Courier New")]
        public string TypewriterFont {
            get {
                return ((string)(this["TypewriterFont"]));
            }
            set {
                this["TypewriterFont"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("16")]
        public double TypewriterFontSize {
            get {
                return ((double)(this["TypewriterFontSize"]));
            }
            set {
                this["TypewriterFontSize"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string TypewriterMargins {
            get {
                return ((string)(this["TypewriterMargins"]));
            }
            set {
                this["TypewriterMargins"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool TypewriterPowerOn {
            get {
                return ((bool)(this["TypewriterPowerOn"]));
            }
            set {
                this["TypewriterPowerOn"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TypewriterReturn {
            get {
                return ((bool)(this["TypewriterReturn"]));
            }
            set {
                this["TypewriterReturn"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string TypewriterTabs {
            get {
                return ((string)(this["TypewriterTabs"]));
            }
            set {
                this["TypewriterTabs"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool TypewriterTypeover {
            get {
                return ((bool)(this["TypewriterTypeover"]));
            }
            set {
                this["TypewriterTypeover"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Consolas")]
        public string TypingPadFont {
            get {
                return ((string)(this["TypingPadFont"]));
            }
            set {
                this["TypingPadFont"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("14")]
        public double TypingPadFontSize {
            get {
                return ((double)(this["TypingPadFontSize"]));
            }
            set {
                this["TypingPadFontSize"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TypingPadTextWrap {
            get {
                return ((bool)(this["TypingPadTextWrap"]));
            }
            set {
                this["TypingPadTextWrap"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.typingtutor.example/author")]
        public string URLAuthor {
            get {
                return ((string)(this["URLAuthor"]));
            }
            set {
                this["URLAuthor"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.typingtutor.example/share?site=facebook&text=")]
        public string URLFacebook {
            get {
                return ((string)(this["URLFacebook"]));
            }
            set {
                this["URLFacebook"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/mail/submit.php")]
        public string URLFeedback {
            get {
                return ((string)(this["URLFeedback"]));
            }
            set {
                this["URLFeedback"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.typingtutor.example/")]
        public string URLHome {
            get {
                return ((string)(this["URLHome"]));
            }
            set {
                this["URLHome"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.typingtutor.example/share?site=linkedin&text=")]
        public string URLLinkedIn {
            get {
                return ((string)(this["URLLinkedIn"]));
            }
            set {
                this["URLLinkedIn"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.typingtutor.example/share?site=twitter&text=")]
        public string URLTwitter {
            get {
                return ((string)(this["URLTwitter"]));
            }
            set {
                this["URLTwitter"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("24")]
        public int VirtualFontSize {
            get {
                return ((int)(this["VirtualFontSize"]));
            }
            set {
                this["VirtualFontSize"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string Voice {
            get {
                return ((string)(this["Voice"]));
            }
            set {
                this["Voice"] = value;
            }
        }
    }
}
