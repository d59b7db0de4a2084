// Stand-in for the WpfAnimatedGif package (not served by NuGet): the members the task pane calls,
// playing the frames of a GIF in an Image with a dispatcher timer.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;

namespace WpfAnimatedGif
{
    public static class ImageBehavior
    {
        private static readonly DependencyProperty AnimationControllerProperty =
            DependencyProperty.RegisterAttached("AnimationController", typeof(ImageAnimationController), typeof(ImageBehavior));

        /// <summary>
        /// Shows the source's first frame and starts playing its frames when it has more than one.
        /// </summary>
        public static void SetAnimatedSource(Image image, ImageSource value)
        {
            GetAnimationController(image)?.Pause();
            var frames = new List<BitmapSource>();
            if (value is BitmapImage bitmap && bitmap.UriSource != null)
            {
                var decoder = BitmapDecoder.Create(bitmap.UriSource, BitmapCreateOptions.None, BitmapCacheOption.OnLoad);
                frames.AddRange(decoder.Frames);
            }
            else if (value is BitmapSource source)
            {
                frames.Add(source);
            }
            image.Source = frames.Count > 0 ? frames[0] : value;
            var controller = new ImageAnimationController(image, frames);
            image.SetValue(AnimationControllerProperty, controller);
            controller.Play();
        }

        /// <summary>
        /// Null until an animated source was set on the image.
        /// </summary>
        public static ImageAnimationController GetAnimationController(Image image) =>
            (ImageAnimationController)image.GetValue(AnimationControllerProperty);
    }

    public class ImageAnimationController
    {
        private readonly Image _image;
        private readonly List<BitmapSource> _frames;
        private readonly DispatcherTimer _timer;
        private int _current;

        internal ImageAnimationController(Image image, List<BitmapSource> frames)
        {
            _image = image;
            _frames = frames;
            _timer = new DispatcherTimer(TimeSpan.FromMilliseconds(100), DispatcherPriority.Render, OnTick, image.Dispatcher);
            _timer.Stop();
        }

        private void OnTick(object sender, EventArgs e)
        {
            _current = (_current + 1) % _frames.Count;
            _image.Source = _frames[_current];
        }

        public void Play()
        {
            if (_frames.Count > 1)
                _timer.Start();
        }

        public void Pause() => _timer.Stop();
    }
}
