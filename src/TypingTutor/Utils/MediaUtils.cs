/*
 * Plays the app's short interface and typing sounds, speaks text aloud, and converts colors
 * between the WinForms and WPF color types. Each PlayX method builds one SoundPlayer for a WAV in
 * the app's Sounds folder on first use, loads it, and reuses it on later calls. Every sound call
 * swallows its exceptions, so a missing or unreadable file just means silence. A shared bellOn
 * flag is set by PlayBellSync and cleared shortly after it finishes, and it keeps the type, tap
 * and spacebar sounds silent while the bell rings. Speech goes through one synthesizer that is
 * created lazily and takes its voice from Settings.Default.Voice when it is created.
 */
using System;
using System.IO;
using System.Media;
using System.Threading.Tasks;
using System.Speech.Synthesis;
using TypingTutor.Properties;

namespace TypingTutor.Utils
{
	/// <summary>
	/// Media utils class
	/// </summary>
	public static class MediaUtils
	{
		// Declare players
		public static SoundPlayer buttonPlayer = null;
		public static SoundPlayer pingPlayer = null;
		public static SoundPlayer typePlayer = null;
		public static SoundPlayer tapPlayer = null;
		public static SoundPlayer returnPlayer = null;
		public static SoundPlayer enterPlayer = null;
		public static SoundPlayer enterUpPlayer = null;
		public static SoundPlayer errorPlayer = null;
		public static SoundPlayer rollPlayer = null;
		public static SoundPlayer scrollPlayer = null;
		public static SoundPlayer bellPlayer = null;
		/// <summary>
		/// Set by PlayBellSync from before playback until about 10 ms after it returns. While it is
		/// set, PlayType, PlayTap and PlaySpacebar return without sound.
		/// </summary>
		private static bool bellOn = false;
		public static SoundPlayer spacebarPlayer = null;
		/// <summary>
		/// Created by the first Speak or SpeakSync call rather than at startup, so the
		/// parameterless SetVoice does nothing until then.
		/// </summary>
		public static SpeechSynthesizer speechSynthesizer = null;
		
		/// <summary>
		/// Play
		/// </summary>
		public static void Play(string path)
		{
			try
			{
				// A new player is built on every call, so nothing is cached. Load reads the whole
				// file synchronously before Play starts it, and any failure, such as a bad path,
				// is swallowed.
				var soundPlayer = new SoundPlayer
				{
					SoundLocation = path
				};
				soundPlayer.Load();
				soundPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Speak
		/// </summary>
		public static void Speak(string text, bool play = true)
		{
			// Null, empty or whitespace text returns before the synthesizer is even created, and
			// so does play set to false.
			if (!play || string.IsNullOrWhiteSpace(text)) return;

			if (speechSynthesizer == null)
			{
				speechSynthesizer = new SpeechSynthesizer();
				SetVoice();
			}

			// Stop current speak
			StopSpeak();

			// SpeakAsync returns at once while speech continues. Because of the cancel just above,
			// rapid calls leave only the latest text being spoken.
			speechSynthesizer.SpeakAsync(text);
		}

		/// <summary>
		/// SetVoice
		/// </summary>
		public static void SetVoice()
		{
			if (speechSynthesizer == null) return;

			SetVoice(speechSynthesizer);
		}

		/// <summary>
		/// SetVoice
		/// </summary>
		public static void SetVoice(SpeechSynthesizer speechSynthesizer)
		{
			// Nothing changes when no voice is configured. A configured name that matches no
			// installed voice leaves the synthesizer's current voice in place.
			if (string.IsNullOrWhiteSpace(Settings.Default.Voice) || speechSynthesizer == null) return;

			// Get all installed voices
			foreach (var installedVoice in speechSynthesizer.GetInstalledVoices())
			{
				// Names are compared exactly, including case, and the first match is selected.
				if (installedVoice.VoiceInfo.Name == Settings.Default.Voice)
				{
					// Set Voice
					speechSynthesizer.SelectVoice(installedVoice.VoiceInfo.Name);
					return;
				}
			}
		}

		/// <summary>
		/// SpeakSync
		/// </summary>
		public static void SpeakSync(string text, bool play = true)
		{
			if (!play || string.IsNullOrWhiteSpace(text)) return;

			if (speechSynthesizer == null)
			{
				speechSynthesizer = new SpeechSynthesizer();
				SetVoice();
			}

			// Stop current speak
			StopSpeak();

			// Unlike Speak, this blocks the calling thread until the whole text has been spoken.
			// The StopSpeak call beforehand only cancels earlier asynchronous speech.
			speechSynthesizer.Speak(text);
		}

		/// <summary>
		/// Stop Speak
		/// </summary>
		public static void StopSpeak()
		{
			// Cancels only speech queued by SpeakAsync, and does nothing before the synthesizer
			// exists.
			speechSynthesizer?.SpeakAsyncCancelAll();
		}

		/// <summary>
		/// Play Button
		/// </summary>
		public static void PlayButton(bool play = true)
		{
			try
			{
				if (!play) return;

				// The path is set and Load runs only once, and later calls reuse the loaded sound.
				// Every PlayX method below follows the same pattern.
				if (buttonPlayer == null)
				{
					buttonPlayer = new SoundPlayer();
					buttonPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Click.wav");
					buttonPlayer.Load();
				}
				// Play returns at once without waiting for the sound to end.
				buttonPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Ping
		/// </summary>
		public static void PlayPing(bool play = true)
		{
			try
			{
				if (!play) return;

				if (pingPlayer == null)
				{
					pingPlayer = new SoundPlayer();
					pingPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Ping.wav");
					pingPlayer.Load();
				}
				pingPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Type
		/// </summary>
		public static void PlayType(bool play = true)
		{
			try
			{
				// Returns silently while PlayBellSync holds bellOn, so no keystroke sound plays
				// during the bell.
				if (!play || bellOn) return;

				if (typePlayer == null)
				{
					typePlayer = new SoundPlayer();
					typePlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Type.wav");
					typePlayer.Load();
				}
				typePlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Tap
		/// </summary>
		public static void PlayTap(bool play = true)
		{
			try
			{
				// Same bellOn check as PlayType.
				if (!play || bellOn) return;

				if (tapPlayer == null)
				{
					tapPlayer = new SoundPlayer();
					tapPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Tap.wav");
					tapPlayer.Load();
				}
				tapPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Spacebar
		/// </summary>
		public static void PlaySpacebar(bool play = true)
		{
			try
			{
				// Same bellOn check as PlayType.
				if (!play || bellOn) return;

				if (spacebarPlayer == null)
				{
					spacebarPlayer = new SoundPlayer();
					spacebarPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Spacebar.wav");
					spacebarPlayer.Load();
				}
				spacebarPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Return
		/// </summary>
		public static void PlayReturn(bool play = true)
		{
			try
			{
				if (!play) return;

				if (returnPlayer == null)
				{
					returnPlayer = new SoundPlayer();
					returnPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Return.wav");
					returnPlayer.Load();
				}
				returnPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Enter
		/// </summary>
		public static void PlayEnter(bool play = true)
		{
			try
			{
				if (!play) return;

				if (enterPlayer == null)
				{
					enterPlayer = new SoundPlayer();
					enterPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Enter.wav");
					enterPlayer.Load();
				}
				enterPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Bell
		/// </summary>
		public static void PlayBell(bool play = true)
		{
			try
			{
				if (!play) return;

				// bellPlayer is shared with PlayBellSync, which loads Bell.wav instead of
				// Ding.wav. Whichever of the two runs first decides which file both of them play
				// from then on.
				if (bellPlayer == null)
				{
					bellPlayer = new SoundPlayer();
					bellPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Ding.wav");
					bellPlayer.Load();
				}
				bellPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Bell Sync
		/// </summary>
		public static void PlayBellSync(bool play = true)
		{
			try
			{
				if (!play) return;

				// Set before loading and playing, so keystroke sounds stay suppressed for the
				// whole blocking playback.
				bellOn = true;

				if (bellPlayer == null)
				{
					bellPlayer = new SoundPlayer();
					bellPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Bell.wav");
					bellPlayer.Load();
				}
				// PlaySync blocks the calling thread until the sound ends.
				bellPlayer.PlaySync();
			}
			catch { }
			finally
			{ 
				// The finally block also runs after the play=false return or an exception, so
				// bellOn is cleared in every case. The 10 ms delay keeps keystroke sounds
				// suppressed a moment past the bell, and BellOff runs as a thread-pool
				// continuation.
				Task.Delay(10).ContinueWith(t => BellOff());
			}
		}

		/// <summary>
		/// BellOff
		/// </summary>
		public static void BellOff()
		{
			bellOn = false;
		}

		/// <summary>
		/// Play Roll
		/// </summary>
		public static void PlayRoll(bool play = true)
		{
			try
			{
				if (!play) return;

				if (rollPlayer == null)
				{
					rollPlayer = new SoundPlayer();
					rollPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Roll.wav");
					rollPlayer.Load();
				}
				rollPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Scroll
		/// </summary>
		public static void PlayScroll(bool play = true)
		{
			try
			{
				if (!play) return;

				if (scrollPlayer == null)
				{
					scrollPlayer = new SoundPlayer();
					scrollPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Scroll.wav");
					scrollPlayer.Load();
				}
				scrollPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Play Error
		/// </summary>
		public static void PlayError(bool play = true)
		{
			try
			{
				if (!play) return;

				if (errorPlayer == null)
				{
					errorPlayer = new SoundPlayer();
					// Loads the same Ping.wav as PlayPing, but through its own player.
					errorPlayer.SoundLocation = Path.Combine(FileUtils.GetAppPath(), "Sounds\\Ping.wav");
					errorPlayer.Load();
				}
				errorPlayer.Play();
			}
			catch { }
		}

		/// <summary>
		/// Convert Color
		/// </summary>
		public static System.Windows.Media.Color GetColor(System.Drawing.Color color)
		{
			// Copies the four 8-bit channels unchanged. For example, A=255, R=30, G=144, B=255
			// gives the same four values in the WPF type.
			return System.Windows.Media.Color.FromArgb(color.A, color.R, color.G, color.B);
		}

		/// <summary>
		/// Convert Color
		/// </summary>
		public static System.Drawing.Color GetColor(System.Windows.Media.Color color)
		{
			// This is the inverse of the overload above, so a round trip through both returns the
			// same ARGB bytes.
			return System.Drawing.Color.FromArgb(color.A, color.R, color.G, color.B);
		}
	}
}
