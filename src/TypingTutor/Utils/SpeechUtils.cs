/*
 * Wraps two speech engines behind one Speak/Stop interface: the desktop System.Speech synthesizer,
 * and the Windows.Media synthesizer, whose audio is rendered to a stream and played through a
 * MediaPlayer. The constructor reads the saved voice setting, picks an engine and records the
 * choice in _isDefault, which Speak and Stop then branch on. Events from either engine are
 * re-raised as this class's SpeakStarted, SpeakProgress and SpeakCompleted. The static VoicesItems
 * list describes the selectable voices for display, with a "Default" entry first, and VoiceItem
 * picks a gender picture for each.
 */
using System;
using System.Collections.ObjectModel;
using System.Speech.Synthesis;
using System.Threading.Tasks;
using System.Web;
using System.Windows;
using System.Windows.Media.Imaging;
using Windows.Media.Core;
using Windows.Media.Playback;

namespace TypingTutor.Utils;

class SpeechUtils
{
    /// <summary>
    /// Used while _isDefault is true; its own events are forwarded through the Speaker_ handlers at
    /// the end of the class.
    /// </summary>
    private SpeechSynthesizer? _defaultSpeaker;
    /// <summary>
    /// Set only when the saved voice names a Windows.Media voice, and used together with
    /// mediaPlayer, which plays the synthesized stream.
    /// </summary>
    private Windows.Media.SpeechSynthesis.SpeechSynthesizer? _specialSpeaker;
    private MediaPlayer? mediaPlayer;
    /// <summary>
    /// Windows.Media voices filled by PopulateVoices; the Voices getter refills the list whenever
    /// it is empty.
    /// </summary>
    private readonly ObservableCollection<Windows.Media.SpeechSynthesis.VoiceInformation> _voices = new();
    private string? _culture;

    /// <summary>
    /// SpeakProgress is raised only on the System.Speech path, and on the MediaPlayer path
    /// SpeakStarted and SpeakCompleted arrive with null event arguments.
    /// </summary>
    public event EventHandler<SpeakStartedEventArgs>? SpeakStarted;
    public event EventHandler<SpeakProgressEventArgs>? SpeakProgress;
    public event EventHandler<SpeakCompletedEventArgs>? SpeakCompleted;

    /// <summary>
    /// Chooses the engine in Speak and Stop; AddDefaultVoice sets it to true, and only a found
    /// Windows.Media voice sets it to false.
    /// </summary>
    private bool _isDefault = true;
    /// <summary>
    /// Starting values that InitializeProperties overwrites from whichever voice it ends up
    /// selecting.
    /// </summary>
    private string? _name = "Default";
    private string? _gender = "Female";
    private string? _language = "English";

    public SpeechUtils()
    {
        InitializeProperties();
    }

    public ObservableCollection<Windows.Media.SpeechSynthesis.VoiceInformation> Voices
    {
        get
        {
            // Lazy refill: if an earlier PopulateVoices call failed and left the list empty, the
            // next read tries again.
            if (_voices.Count < 1)
            {
                PopulateVoices();
            }

            return _voices;
        }
    }

    public string? Name { get => _name; set => _name = value; }
    public string? Gender { get => _gender; set => _gender = value; }
    public string? Culture { get => _culture; set => _culture = value; }
    public string? Language { get => _language; set => _language = value; }

    /// <summary>
    /// Lookup order for the saved voice name: an empty value or "Default" takes the System.Speech
    /// default voice; otherwise installed System.Speech voices are searched by name, then
    /// Windows.Media voices by display name. If neither search matches, or anything throws, it
    /// falls back to the default voice, so a speaker is set up on every path that returns normally.
    /// </summary>
    public void InitializeProperties()
    {
        PopulateVoices();

        try
        {
            var voiceName = Properties.Settings.Default.Voice;

            if (string.IsNullOrEmpty(voiceName) || voiceName == "Default")
            {
                AddDefaultVoice();
            }
            else
            {
                var tempSpeaker = new SpeechSynthesizer();
                // A match here keeps tempSpeaker, with that voice selected, as _defaultSpeaker;
                // returning right away skips the Windows.Media search.
                foreach (InstalledVoice voice in tempSpeaker.GetInstalledVoices())
                {
                    if (voice.VoiceInfo.Name == voiceName)
                    {
                        tempSpeaker.SelectVoice(voice.VoiceInfo.Name);
                        AddDefaultVoice(tempSpeaker);
                        return;
                    }
                }

                _specialSpeaker = new Windows.Media.SpeechSynthesis.SpeechSynthesizer();

                // There is no break, so when several voices share the display name, the last one
                // wins.
                foreach (var voice in Voices)
                {
                    if (voice.DisplayName == voiceName)
                    {
                        _specialSpeaker.Voice = voice;
                    }
                }

                // Only when a voice is assigned does the MediaPlayer path get built; the player's
                // open and end events stand in for speech start and completion.
                if (_specialSpeaker.Voice != null)
                {
                    _isDefault = false;
                    mediaPlayer = new MediaPlayer();
                    mediaPlayer.MediaOpened += MediaPlayer_MediaOpened;
                    mediaPlayer.MediaEnded += MediaPlayer_MediaEnded;
                    Name = _specialSpeaker.Voice.DisplayName;
                    Gender = _specialSpeaker.Voice.Gender.ToString();
                    // Language briefly holds the raw language tag and is then replaced by the
                    // readable name, while Culture keeps the tag.
                    Language = _specialSpeaker.Voice.Language;
                    Culture = _specialSpeaker.Voice.Language;
                    Language = LanguageUtils.GetLanguageName(_specialSpeaker.Voice.Language);
                }
                else
                {
                    LogUtils.Log($"Unable to find selected voice {voiceName}", LogMode.Debug);
                    AddDefaultVoice();
                }
            }
        }
        catch (Exception ex)
        {
            // Any failure, including reading the setting, still leaves a working default speaker.
            LogUtils.Log(ex);
            AddDefaultVoice();
        }
    }

    private void MediaPlayer_MediaEnded(MediaPlayer sender, object args)
    {
        SpeakCompleted?.Invoke(this, null!);
    }

    private void MediaPlayer_MediaOpened(MediaPlayer sender, object args)
    {
        SpeakStarted?.Invoke(this, null!);
    }

    /// <summary>
    /// Takes the given synthesizer, with its voice already selected, or creates one with the system
    /// default voice, then hooks its events and copies its voice details into Name, Gender, Culture
    /// and Language.
    /// </summary>
    private void AddDefaultVoice(SpeechSynthesizer? speechSynthesizer = null)
    {
        _isDefault = true;
        if (speechSynthesizer == null)
        {
            _defaultSpeaker = new SpeechSynthesizer();
        }
        else
        {
            _defaultSpeaker = speechSynthesizer;
        }

        _defaultSpeaker.SpeakStarted += Speaker_SpeakStarted;
        _defaultSpeaker.SpeakCompleted += Speaker_SpeakCompleted;
        _defaultSpeaker.SpeakProgress += Speaker_SpeakProgress;

        Name = _defaultSpeaker.Voice.Name;
        Gender = _defaultSpeaker.Voice.Gender.ToString();
        Culture = _defaultSpeaker.Voice.Culture.Name;
        Language = LanguageUtils.GetLanguageName(_defaultSpeaker.Voice.Culture.Name);
    }

    public void PopulateVoices()
    {
        // Cleared first so that repeated calls do not add duplicates; if AllVoices throws, the
        // list stays empty or partial.
        _voices.Clear();

        try
        {
            foreach (Windows.Media.SpeechSynthesis.VoiceInformation voice in Windows.Media.SpeechSynthesis.SpeechSynthesizer.AllVoices)
            {
                _voices.Add(voice);
            }
        }
        catch (Exception ex)
        {
            LogUtils.Log(ex);
        }
    }

    public void Speak(string text)
    {
        // Blank or whitespace-only text is ignored and does not stop speech that is already
        // playing.
        if (string.IsNullOrWhiteSpace(text))
        {
            return;
        }

        // Stopping first makes each new text interrupt whatever is still being spoken.
        Stop();

        if (_isDefault)
        {
            _defaultSpeaker?.SpeakAsync(text);
        }
        else
        {
            // The returned task is not awaited, so Speak returns before synthesis of the stream
            // finishes.
            SpeakSpecial(text);
        }
    }

    private async Task SpeakSpecial(string text)
    {
        if (_specialSpeaker != null && mediaPlayer != null)
        {
            var stream = await _specialSpeaker.SynthesizeTextToStreamAsync(text);
            // The stream's content type is passed so the player can recognize the audio format.
            mediaPlayer!.Source = MediaSource.CreateFromStream(stream, stream.ContentType);
            mediaPlayer.Play();
        }
    }

    public void Stop()
    {
        // The System.Speech path cancels only while speaking; the MediaPlayer path pauses the
        // player, whatever its state.
        if (_isDefault)
        {
            if (_defaultSpeaker != null && _defaultSpeaker.State == SynthesizerState.Speaking)
            {
                _defaultSpeaker.SpeakAsyncCancelAll();
            }
        }
        else
        {
            if (mediaPlayer != null)
            {
                mediaPlayer.Pause();
            }
        }
    }

    private void Speaker_SpeakStarted(object? _, SpeakStartedEventArgs e)
    {
        SpeakStarted?.Invoke(this, e);
    }

    private void Speaker_SpeakProgress(object? _, SpeakProgressEventArgs e)
    {
        SpeakProgress?.Invoke(this, e);
    }

    private void Speaker_SpeakCompleted(object? _, SpeakCompletedEventArgs e)
    {
        SpeakCompleted?.Invoke(this, e);
    }

    /// <summary>
    /// Static, so it is shared by every instance and filled once on first use of VoicesItems.
    /// </summary>
    private static readonly ObservableCollection<VoiceItem> _voicesItems = new();

    public static ObservableCollection<VoiceItem> VoicesItems
    {
        get
        {
            if (_voicesItems.Count < 1)
            {
                PopulateVoiceItems();
            }

            return _voicesItems;
        }
    }

    /// <summary>
    /// Builds one entry for the System.Speech default voice, named "Default", and then one per
    /// Windows.Media voice. The separate try blocks keep a failure in one engine from dropping the
    /// other engine's entries. The short language field comes from LanguageCodes, keyed by the
    /// result of Get2ISOLangiageCode, and is empty when that key is missing.
    /// </summary>
    public static void PopulateVoiceItems()
    {
        var languageCodes = LanguageUtils.LanguageCodes;
        _voicesItems.Clear();
        string langLong;
        string langShort;
        string langCulture;
        try
        {
            var speaker = new SpeechSynthesizer();
            langLong = speaker.Voice.Culture.Name;
            langCulture = LanguageUtils.Get2ISOLangiageCode(langLong);
            if (languageCodes.ContainsKey(langCulture))
            {
                langShort = languageCodes[langCulture];
            }
            else
            {
                langShort = string.Empty;
            }

            // Named "Default", the same value InitializeProperties treats as the default voice
            // setting, so GetVoiceItem("Default") finds this entry.
            _voicesItems.Add(new VoiceItem("Default", speaker.Voice.Gender.ToString(), langLong, langShort));
        }
        catch (Exception ex)
        {
            LogUtils.Log(ex);
        }

        try
        {
            foreach (Windows.Media.SpeechSynthesis.VoiceInformation voice in Windows.Media.SpeechSynthesis.SpeechSynthesizer.AllVoices)
            {
                langLong = voice.Language;
                langCulture = LanguageUtils.Get2ISOLangiageCode(langLong);
                if (languageCodes.ContainsKey(langCulture))
                {
                    langShort = languageCodes[langCulture];
                }
                else
                {
                    langShort = "";
                }

                _voicesItems.Add(new VoiceItem(voice.DisplayName, voice.Gender.ToString(), langLong, langShort));
            }
        }
        catch (Exception ex)
        {
            LogUtils.Log(ex);
        }
    }

    /// <summary>
    /// Linear search by exact Name that returns the first match, or null. Going through VoicesItems
    /// fills the list on first use.
    /// </summary>
    public static VoiceItem? GetVoiceItem(string voiceName)
    {
        foreach (VoiceItem voice in VoicesItems)
        {
            if (voice.Name == voiceName)
            {
                return voice;
            }
        }

        return null;
    }

    public static VoiceItem? GetCurrentVoiceItem()
    {
        return GetVoiceItem(Properties.Settings.Default.Voice);
    }
}
#pragma warning restore CA1416 // Validate platform compatibility

/// <summary>
/// Display record for one selectable voice.
/// </summary>
class VoiceItem
{
    public VoiceItem(string name, string gender, string culture, string language)
    {
        Name = name;
        Gender = gender;
        Culture = culture;
        Language = language;
    }

    public string Name { get; set; }
    public string Gender { get; set; }
    public string Culture { get; set; }
    public string Language { get; set; }

    public BitmapImage Image
    {
        // Only the exact text "Male" picks the male image; any other gender text, such as "Female"
        // or "Neutral", gets the female one. The property returns null when the resource is not
        // found.
        get
        {
            object? img;
            if (Gender == "Male")
            {
                img = Application.Current.TryFindResource("ImgMale");
            }
            else
            {
                img = Application.Current.TryFindResource("ImgFemale");
            }

            if (img != null)
            {
                return (BitmapImage)img;
            }

            return null!;
        }
    }
}
