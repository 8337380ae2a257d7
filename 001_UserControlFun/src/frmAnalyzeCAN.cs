// CANCutter's per-ID analysis ("Анализ"): each CAN ID found in the .can file, with the count of its
// records (records with a good CRC and a DLC of 0-8).
namespace CANcutter {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;

    public class frmAnalyzeCAN : Window {
        const int MIN_SOCK_CAN_PACKET = 16;

        public string CANfilename = "";
        public string ASCfilename = "";
        public string BLFfilename = "";
        private TextBox txtResult = new TextBox();

        public frmAnalyzeCAN() {
            Title = "Анализ CAN";
            Width = 360;
            Height = 480;
            txtResult.IsReadOnly = true;
            txtResult.FontFamily = new FontFamily("Consolas");
            txtResult.VerticalScrollBarVisibility = ScrollBarVisibility.Auto;
            Content = txtResult;
            Loaded += (s, e) => Analyze();
        }

        private void Analyze() {
            // The key keeps the 29 ID bits and the extended flag (bit 30).
            SortedDictionary<uint, long> ids = new SortedDictionary<uint, long>();
            try {
                byte[] arr = new byte[4096];
                using (FileStream fs = File.OpenRead(CANfilename)) {
                    int len;
                    while ((len = fs.Read(arr, 0, arr.Length)) > 0) {
                        for (int I1 = 0; I1 + MIN_SOCK_CAN_PACKET <= len; I1 += MIN_SOCK_CAN_PACKET) {
                            if (arr[I1] != clsCANFile.CalculateCRC8_TAB(ref arr, 0, I1 + 1, 0x0F)) continue;
                            if ((arr[I1 + 3] >> 4) > 8) continue;
                            uint id = BitConverter.ToUInt32(arr, I1 + 4) & 0x5FFFFFFF;
                            long count;
                            ids.TryGetValue(id, out count);
                            ids[id] = count + 1;
                        }
                    }
                }
            }
            catch (Exception e) {
                MessageBox.Show(e.Message, "Error!");
            }
            StringBuilder str = new StringBuilder("ID          Количество" + Environment.NewLine);
            foreach (KeyValuePair<uint, long> id in ids)
                str.AppendLine(((id.Key & 0x1FFFFFFF).ToString("X") + (((id.Key & 0x40000000) != 0) ? "x" : "")).PadRight(12) + id.Value);
            txtResult.Text = str.ToString();
        }
    }
}
