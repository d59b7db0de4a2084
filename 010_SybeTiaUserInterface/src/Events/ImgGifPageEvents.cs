using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using SybeTia.CCLib;
using SybeTia.CCLib.Models;
using WpfAnimatedGif;

namespace SybeTia.UserInterface.Events
{
    internal static class ImgGifPageEvents
    {
        /// <summary>
        /// Gets the main instance of the WpfInterface, the cast to WpfInterface and GetUIElement() methods are used to ensure the instance is of the correct type and accessible
        /// </summary>
        private static WpfInterface? MainInstance { get => MCContext.APPINSTANCE?.USERINTERFACE.GetUIElement() as WpfInterface; }
        public static void Load()
        {

            BitmapImage bitmapGif = new ();
            bitmapGif.BeginInit();
            // Loads the GIF as a pack resource from this assembly.
            bitmapGif.UriSource = new Uri("pack://application:,,,/SybeTia.UserInterface;component/Resources/mc-load.gif");
            bitmapGif.EndInit();

            ImageBehavior.SetAnimatedSource(MainInstance.imgGif, bitmapGif);
        }

        public static void SetDescription(string description)
        {
            MainInstance.imggifDescription.Text = description;
        }
      
        public static void Stop()
        {
            var controller = ImageBehavior.GetAnimationController(MainInstance.imgGif);
            // The controller is null until an animated source is set, so Stop and Start do nothing
            // before Load.
            controller?.Pause();
        }

        public static void Start()
        {
            var controller = ImageBehavior.GetAnimationController(MainInstance.imgGif);
            controller?.Play();
        }
    }
}
