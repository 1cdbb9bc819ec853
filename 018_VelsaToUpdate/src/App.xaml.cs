using System.Windows;
namespace VelsaTo.Update {
    public partial class App : Application {
    }
}
