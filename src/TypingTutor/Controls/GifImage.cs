/*
 * Setting GifSource decodes every frame and shows the first. A timer then steps Source through the
 * frames, using the first frame's delay for all of them. Each load stops the timer and resets the
 * frames, index and Source. A load failure is logged and leaves the image blank.
 */
using System;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// An Image that plays the frames of an animated GIF file (GifSource, a file path) at the
    /// frame delay the file gives, 100 ms where it gives none. IsAutoStart starts it as soon as
    /// both are set.
    /// </summary>
    public class GifImage : Image
    {
        /// <summary>
        /// A DispatcherTimer ticks on the UI thread, so Timer_Tick can set Source directly.
        /// </summary>
        private readonly DispatcherTimer _timer = new DispatcherTimer();
        private BitmapFrame[] _frames = Array.Empty<BitmapFrame>();
        private int _frameIndex;
        private string _gifSource;
        private bool _isAutoStart;

        public GifImage()
        {
            _timer.Tick += Timer_Tick;
        }

        public string GifSource
        {
            get => _gifSource;
            set
            {
                _gifSource = value;
                // Setting a new source stops any running animation. It restarts only if
                // IsAutoStart is set.
                LoadFrames();
            }
        }

        public bool IsAutoStart
        {
            get => _isAutoStart;
            set
            {
                _isAutoStart = value;
                // Setting this to false does not stop an animation that is already running.
                if (_isAutoStart)
                    StartAnimation();
            }
        }

        public void StartAnimation()
        {
            // A single-frame image or a failed load never starts the timer. This also keeps the
            // modulo in Timer_Tick from dividing by zero.
            if (_frames.Length > 1)
                _timer.Start();
        }

        public void StopAnimation()
        {
            _timer.Stop();
        }

        private void LoadFrames()
        {
            StopAnimation();
            _frames = Array.Empty<BitmapFrame>();
            _frameIndex = 0;
            Source = null;
            try
            {
                // new Uri needs an absolute path; a relative or null path throws and is caught
                // below. OnLoad reads all pixels during decoding.
                var decoder = new GifBitmapDecoder(new Uri(_gifSource), BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.OnLoad);
                _frames = new BitmapFrame[decoder.Frames.Count];
                decoder.Frames.CopyTo(_frames, 0);
                if (_frames.Length > 0)
                {
                    Source = _frames[0];
                    // Only the first frame's delay is read. Later frames with other delays still
                    // play at this interval.
                    _timer.Interval = TimeSpan.FromMilliseconds(GetDelay(_frames[0]));
                }
                if (_isAutoStart)
                    StartAnimation();
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        private static int GetDelay(BitmapFrame frame)
        {
            try
            {
                // the graphic control extension gives the delay in hundredths of a second
                if (frame.Metadata is BitmapMetadata metadata && metadata.GetQuery("/grctlext/Delay") is ushort delay && delay > 0)
                    return delay * 10;
            }
            catch (NotSupportedException)
            {
            }
            return 100;
        }

        private void Timer_Tick(object sender, EventArgs e)
        {
            // With 3 frames the index runs 1, 2, 0, 1, and so on, looping forever.
            _frameIndex = (_frameIndex + 1) % _frames.Length;
            Source = _frames[_frameIndex];
        }
    }
}
