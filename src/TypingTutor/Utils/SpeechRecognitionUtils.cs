/*
 * Wraps a Windows speech recognizer in continuous mode and raises SpeechRecognized with the text
 * of each recognized phrase. The constructor creates the recognizer and hooks its session events.
 * InitializeRecognizer must then run to add the phrase list, compile it and start listening. Stop,
 * pause and cancel do nothing while the recognizer is idle, and Resume acts only when it is
 * paused.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Windows.Globalization;
using Windows.Media.SpeechRecognition;

namespace TypingTutor.Utils
{
	public class SpeechRecognitionUtils
	{
		SpeechRecognizer? _speechRecognizer;
		public event EventHandler<string>? SpeechRecognized;

		public SpeechRecognitionUtils(Language? language = null)
		{
			if (language == null)
			{
				_speechRecognizer = new SpeechRecognizer();
			}
			else
			{
				_speechRecognizer = new SpeechRecognizer(language);
			}

			_speechRecognizer.ContinuousRecognitionSession.ResultGenerated += ContinuousRecognitionSession_ResultGenerated;
			_speechRecognizer.ContinuousRecognitionSession.Completed += ContinuousRecognitionSession_Completed;
		}

		/// <summary>
		/// Each call adds one more list constraint, which limits recognition to the given phrases.
		/// Compilation must finish before the session starts.
		/// </summary>
		public async Task InitializeRecognizer(List<string> commands)
		{
			_speechRecognizer?.Constraints.Add(new SpeechRecognitionListConstraint(commands));
			await _speechRecognizer?.CompileConstraintsAsync();
			await StartAsync();
		}

		public async Task StartAsync()
		{
			if (_speechRecognizer != null)
			{
				await _speechRecognizer.ContinuousRecognitionSession.StartAsync();
			}
		}

		public async Task StopAsync()
		{
			if (_speechRecognizer != null)
			{
				if (_speechRecognizer.State != SpeechRecognizerState.Idle)
				{
					await _speechRecognizer.ContinuousRecognitionSession.StopAsync();
				}
			}
		}

		public async Task PauseAsync()
		{
			if (_speechRecognizer != null)
			{
				if (_speechRecognizer.State != SpeechRecognizerState.Idle)
				{
					await _speechRecognizer.ContinuousRecognitionSession.PauseAsync();
				}
			}
		}

		public async Task CancelAsync()
		{
			if (_speechRecognizer != null)
			{
				if (_speechRecognizer.State != SpeechRecognizerState.Idle)
				{
					await _speechRecognizer.ContinuousRecognitionSession.CancelAsync();
				}
			}
		}

		public void Resume()
		{
			if (_speechRecognizer == null)
			{
				return;
			}

			if (_speechRecognizer.State == SpeechRecognizerState.Paused)
			{
				_speechRecognizer.ContinuousRecognitionSession.Resume();
			}
		}

		/// <summary>
		/// Forwards only the recognized text; the result's other details are not passed on.
		/// </summary>
		void ContinuousRecognitionSession_ResultGenerated(SpeechContinuousRecognitionSession sender, SpeechContinuousRecognitionResultGeneratedEventArgs args)
		{
			if (SpeechRecognized != null)
			{
				SpeechRecognized(this, args.Result.Text);
			}
		}

		void ContinuousRecognitionSession_Completed(SpeechContinuousRecognitionSession sender, SpeechContinuousRecognitionCompletedEventArgs args)
		{

		}

		/// <summary>
		/// Disposes the underlying recognizer; nothing else in the class creates a new one
		/// afterwards.
		/// </summary>
		public void Clear()
		{
			if (_speechRecognizer == null)
			{
				return;
			}

			_speechRecognizer.Dispose();
		}
	}
}
