using SybeTia.CCLib;
using System.Windows;

namespace SybeTia.App
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
    }
}
