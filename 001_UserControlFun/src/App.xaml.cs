// The application that starts CANCutter: App.xaml opens Window1.
namespace UserControlFun {
    using System.Windows;

    public partial class App : Application {
    }
}
