// CANCutter's settings window: edits CCSettings.xml (the Cut flag of the 8 CAN channels, the time
// message ID and whether the preparation for the Workshop is on).
namespace CANcutter {
    using System.Windows;
    using System.Windows.Controls;

    public class windowSettings : Window {
        private clsSettings settings = new clsSettings();
        private CheckBox[] chkCut = new CheckBox[8];
        private TextBox txtIDTimeMess = new TextBox();
        private CheckBox chkEnableCut = new CheckBox();

        public windowSettings() {
            Title = "Настройки";
            SizeToContent = SizeToContent.WidthAndHeight;
            settings.LoadSettings();
            StackPanel panel = new StackPanel { Margin = new Thickness(8) };
            for (int i = 0; i < chkCut.Length; i++) {
                chkCut[i] = new CheckBox { Content = "CAN " + (i + 1), IsChecked = settings.Cut[i], Margin = new Thickness(2) };
                panel.Children.Add(chkCut[i]);
            }
            panel.Children.Add(new Label { Content = "IDTimeMess" });
            txtIDTimeMess.Text = settings.IDTimeMess.ToString();
            panel.Children.Add(txtIDTimeMess);
            chkEnableCut.Content = "Подготовка CAN (enable_cut)";
            chkEnableCut.IsChecked = settings.enable_cut;
            chkEnableCut.Margin = new Thickness(2);
            panel.Children.Add(chkEnableCut);
            Button btnSave = new Button { Content = "Сохранить", Margin = new Thickness(2) };
            btnSave.Click += btnSave_Click;
            panel.Children.Add(btnSave);
            Content = panel;
        }

        private void btnSave_Click(object sender, RoutedEventArgs e) {
            uint id;
            if (!uint.TryParse(txtIDTimeMess.Text, out id)) {
                MessageBox.Show("IDTimeMess: введите число", "Ошибка");
                return;
            }
            settings.IDTimeMess = id;
            settings.enable_cut = chkEnableCut.IsChecked == true;
            for (int i = 0; i < chkCut.Length; i++)
                settings.Cut[i] = chkCut[i].IsChecked == true;
            settings.CreateSettingsFile();
            Close();
        }
    }
}
