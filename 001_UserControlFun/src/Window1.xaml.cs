/*
 * Drives a WPF window that works on .can log files made of 16-byte records. Opening a file indexes
 * the Unix time records in its first and last 512 KiB to give the range slider its time span.
 * Moving the thumbs sets datetmps and datetmpe, searchoffsets turns them into byte offsets through
 * BinarySearch and searchoffsetfromdate, and WriteCutFiles copies that byte range into one or more
 * new files. Four BackgroundWorkers run the longer jobs over 4096-byte chunks: conversion to ASC
 * text and to BLF through clsCANFile and the native binlog library, a CRC report, and a filtered
 * copy. Most methods share the mbr reader, the arrtmp buffer, the offsets and the counters as
 * fields, and each job closes mbr before reopening the file, so a file must first be opened
 * through button1_Click.
 */
namespace UserControlFun {
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Runtime.InteropServices;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using System.Windows.Input;
    using System.Text.RegularExpressions;
    using System.IO;
    using Microsoft.Win32;
    using System.Globalization;
    using CANcutter;

    public partial class Window1 : Window {
        /// <summary>
        /// Mirrors the eight 16-bit fields of the Win32 SYSTEMTIME structure in their native order;
        /// converttoblf fills it from the rounded start time and passes it by reference to
        /// BLSetMeasurementStartTime. A C# struct is laid out sequentially by default, so the field
        /// order here is the order the native side reads.
        /// </summary>
        public struct LPSYSTEMTIME
        {
            public ushort wYear;
            public ushort wMonth;
            /// <summary>
            /// Receives the DayOfWeek enum cast to ushort, which counts Sunday as 0.
            /// </summary>
            public ushort wDayOfWeek;
            public ushort wDay;
            public ushort wHour;
            public ushort wMinute;
            public ushort wSecond;
            public ushort wMilliseconds;
        }

        /// <summary>
        /// With Pack = 1 there is no padding, so 4 + 2 + 2 + 4 + 4 gives a 16-byte base; field
        /// order and types must stay as they are for the marshalled layout to hold.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        public struct VBLObjectHeaderBase
        {
            public UInt32 mSignature;
            public UInt16 mHeaderSize;
            public UInt16 mHeaderVersion;
            public UInt32 mObjectSize;
            public UInt32 mObjectType;
        }

        /// <summary>
        /// The 16-byte base plus 4 + 2 + 2 + 8 bytes makes this header 32 bytes.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        public struct VBLObjectHeader
        {
            public VBLObjectHeaderBase mBase;
            public UInt32 mObjectFlags;
            public UInt16 mReserved;
            public UInt16 mObjectVersion;
            public double mObjectTimeStamp;
        }

        /// <summary>
        /// The 32-byte header, then 2 + 1 + 1 + 4 bytes and the 8 data bytes, give 48 bytes in
        /// total when marshalled.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, Pack = 1)]
        public struct VBLCANMessage
        {
            public VBLObjectHeader mHeader;
            public UInt16 mChannel;
            public byte mFlags;
            public byte mDLC;
            public UInt32 mID;

            /// <summary>
            /// ByValArray with SizeConst = 8 marshals mData inline as exactly eight bytes, so the
            /// array must hold eight bytes when the struct is passed to native code.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 8)]
            public byte[] mData;
        }

        /// <summary>
        /// Entry points of the native binlog library, all cdecl. converttoblf opens a handle with
        /// BLCreateFile, configures it, passes it to clsCANFile.ByteToBLF for each chunk and
        /// releases it with BLCloseHandle.
        /// </summary>
        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr BLCreateFile(string filename, UInt32 accessMode);

        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern void BLCloseHandle(IntPtr fileHandle);

        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern bool BLSetApplication(IntPtr hFile, byte appID, byte appMajor, byte appMinor, byte appBuild);

        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern bool BLSetWriteOptions(IntPtr hFile, uint dwCompression, uint dwReserved);

        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern bool BLSetMeasurementStartTime(IntPtr hFile, ref LPSYSTEMTIME lpStartTime);

        [DllImport("binlog.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern bool BLReadObject(IntPtr fileHandle, VBLObjectHeaderBase hbase, ushort size);

        public string WindowTitle { get; set; }

        /// <summary>
        /// Path of the loaded .can file; openfile derives the four output names below from it by
        /// replacing its last four characters.
        /// </summary>
        private string CANfilename = "";
        /// <summary>
        /// Block size of 512 KiB (524288 bytes) used by startread and BinarySearch. startread
        /// lowers it for files shorter than one block and sets it back afterwards, and
        /// WriteCutFiles copies through a buffer of twice this size.
        /// </summary>
        private int mpage = 524288;
        private string ASCfilename = "";
        private string BLFfilename = "";
        private string CRCfilename = "";
        private string WSfilename = "";        
        private int sec = 1;
        /// <summary>
        /// One worker per long job; slider_Loaded wires all four to the same progress and
        /// completion handlers.
        /// </summary>
        private BackgroundWorker worker = new BackgroundWorker();
        private BackgroundWorker workerCRC = new BackgroundWorker();
        private BackgroundWorker workerWS = new BackgroundWorker();
        private BackgroundWorker workerBLF = new BackgroundWorker();
        private clsSettings clsSettings = new clsSettings();
        private clsCANFile clsCANFile = new clsCANFile();
        /// <summary>
        /// Start and end times picked with the slider thumbs; BinarySearch can move them to the
        /// time it actually found.
        /// </summary>
        private DateTime datetmps;
        private DateTime datetmpe;
        /// <summary>
        /// Time of the most recent time record decoded by searchoffsetfromdate. Its default value
        /// means nothing has been decoded yet, which is the loop test in BinarySearch.
        /// </summary>
        private DateTime datetmp;
        private DateTime copytime;
        /// <summary>
        /// Identifier of the time record that searchoffsetfromdate looks for; button1_Click
        /// replaces this initial value with the configured IDTimeMess shifted right by three bits.
        /// </summary>
        private uint idtimemess = 24474;
        /// <summary>
        /// Time and absolute offset of the previous Unix time record seen by CRCByteToStr. They
        /// carry over between 4096-byte chunks, so a jump across a chunk boundary is still
        /// reported, and they are reset when CheckCRC and CutAllCAN finish.
        /// </summary>
        private DateTime prevUnixTime;
        private string filelengthstr;
        /// <summary>
        /// Length of the loaded file in bytes; offe defaults to it, and every progress value is a
        /// fraction of it.
        /// </summary>
        private long filelength;
        /// <summary>
        /// Start and end byte offsets of the cut range; BinarySearch returns -1 when it finds
        /// nothing, which button_Click reports as an error.
        /// </summary>
        private long offs;
        private long offe;
        /// <summary>
        /// Block buffer shared by startread, callbackindexing, BinarySearch and
        /// searchoffsetfromdate.
        /// </summary>
        private byte[] arrtmp;
        /// <summary>
        /// count stays 0 until callbackindexing meets its first time record, which then fills the
        /// start fields. datemesscount counts every time record that callbackindexing meets.
        /// </summary>
        private int count;
        private int datemesscount;
        /// <summary>
        /// blocks = filelength / mpage, the highest block index that BinarySearch probes.
        /// </summary>
        private long blocks;
        private long blocksize;
        private long messcount;
        /// <summary>
        /// Shared reader over the .can file, reopened by each operation. Every long operation calls
        /// mbr.Close() first, so startread must have created the reader before any of them runs.
        /// </summary>
        private BinaryReader mbr;
        private byte[] arrtmp1;
        private float time;
        private float prevtime;
        private StreamWriter sw_gps;
        /// <summary>
        /// Index 0 counts records whose CRC matches and index 1 those whose CRC does not;
        /// CRCByteToStr and WSByteToStr add to them.
        /// </summary>
        private long[] CRC8_counter = new long[2];
        /// <summary>
        /// In CheckCRC this counts Unix time records; it feeds the "DLC &gt; 8" line of the report.
        /// </summary>
        private long DLCerr_counter = 0;
        private long prevStreamPos = 0;
        /// <summary>
        /// Every record in a .can file takes 16 bytes, so all the scans below step by this size.
        /// </summary>
        const int MIN_SOCK_CAN_PACKET = 16;
        const int MIN_LEN_PACKETS = 256;

        /// <summary>
        /// Matches any run of characters other than hex digits, dot and minus; IsTextAllowed
        /// rejects input that contains such a run.
        /// </summary>
        private static readonly Regex _regex = new Regex("[^0-9a-fA-F.-]+"); //regex that matches disallowed text
        public Window1() {
            InitializeComponent();
            Version ver = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version;
            Title = string.Format("CANCutter v{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build);
        }
        /// <summary>
        /// Derives the byte range from the slider, lets a single-file cut override it with hex
        /// addresses, asks for confirmation and then runs WriteCutFiles on the UI thread.
        /// </summary>
        private void button_Click(object sender, RoutedEventArgs e) //—поиск временных меток,определение границ и куда их обрезать
        {          
            copytime = DateTime.Now;
            searchoffsets();
            // Sizes are shown in whole KiB by integer division, so a 1536-byte range shows as 1KB.
            label1.Content = offs + " " + offe + Environment.NewLine + ((offe - offs) / 1024).ToString() + "KB";
            if (offe == -1 || offs == -1)
                MessageBox.Show("Временная метка не найдена", "Ошибка");
            else
            {
                string sMess = "От: " + datetmps.ToLongTimeString() + " " + datetmps.ToLongDateString() + Environment.NewLine +
                        "До: " + datetmpe.ToLongTimeString() + " " + datetmpe.ToLongDateString() + Environment.NewLine;
                // Index 0 means one output file; index n means n + 1 files of about equal size.
                if (comboBox.SelectedIndex == 0)
                {
                    Int64 _baddr;
                    
                    // The typed addresses count only while the boxes are visible, which
                    // StackPanel_PreviewMouseMove allows only when the whole time range and one
                    // file are selected.
                    if (txtBoxAddressFrom.Text.Length > 0 && txtBoxAddressFrom.Visibility == Visibility.Visible)
                    {
                        // Parsed as hexadecimal, so "1A0" means 416; text containing a dot or
                        // minus, which the input filter lets through, fails here and aborts with
                        // an error.
                        if (!Int64.TryParse(txtBoxAddressFrom.Text, System.Globalization.NumberStyles.HexNumber, null, out _baddr))
                        {
                            MessageBox.Show("Неверный адрес", "Ошибка");
                            return;
                        }
                        if (_baddr <= filelength)
                        {
                            offs = _baddr;
                        }
                        else
                        {
                            // A start beyond the file is pulled back to the last 16-byte record,
                            // and the box is rewritten in hex to show the clamped value.
                            offs = filelength - MIN_SOCK_CAN_PACKET;
                            txtBoxAddressFrom.Text = offs.ToString("X");
                        }
                        
                    }

                    if (txtBoxAddressTo.Text.Length > 0 && txtBoxAddressTo.Visibility == Visibility.Visible)
                    {
                        if (!Int64.TryParse(txtBoxAddressTo.Text, System.Globalization.NumberStyles.HexNumber, null, out _baddr))
                        {
                            MessageBox.Show("Неверный адрес", "Ошибка");
                            return;
                        }
                        if (_baddr <= filelength)
                        {
                            offe = _baddr;
                        }
                        else
                        {
                            // An end beyond the file is clamped to the file length and written
                            // back in hex.
                            offe = filelength;
                            txtBoxAddressTo.Text = offe.ToString("X");
                        }
                        
                    }

                    // Equal addresses pass this check and give an empty output file.
                    if (offe < offs)
                    {
                        MessageBox.Show("Конечный адрес меньше начального", "Ошибка");
                        return;
                    }

                    // The single-file message states the size after the address overrides were
                    // applied.
                    sMess = "Итоговый размер файла будет равен " + ((offe - offs) / 1024).ToString() + "KB" + Environment.NewLine + sMess;
                    if (MessageBox.Show(sMess +
                        "Желаете продолжить?", "Подтвердите действие", MessageBoxButton.OKCancel) == MessageBoxResult.OK)
                    {
                        copytime = DateTime.Now;
                        WriteCutFiles();
                    }

                }
                else
                {
                    // The per-file estimate divides the range by the file count; for example, 3
                    // MiB split into three files (index 2) gives 1024KB each.
                    sMess = "Итоговый размер файлов будет равен " + (((offe - offs) / (comboBox.SelectedIndex + 1)) / 1024).ToString() + "KB" + Environment.NewLine + sMess;
                    if (MessageBox.Show(sMess +
                        "Количество файлов: " + (comboBox.SelectedIndex + 1).ToString() + Environment.NewLine +
                        "Желаете продолжить?", "Подтвердите действие", MessageBoxButton.OKCancel) == MessageBoxResult.OK)
                    {
                        copytime = DateTime.Now;
                        WriteCutFiles();
                    }
                }
            }
        }
        /// <summary>
        /// Runs when the slider loads: makes sure the settings file exists, shows the workshop
        /// button only when cutting is enabled, and wires the workers. Each worker has
        /// WorkerReportsProgress set because ReportProgress throws without it.
        /// </summary>
        private void slider_Loaded(object sender, RoutedEventArgs e) //ѕровер€ем есть ли файл насроек, грузим настройки, вешаем событи€ на фоновые процессы
        {            
            // A relative path, so the file is looked up in the current working directory. When it
            // is missing, a separate clsSettings instance creates it, and LoadSettings on the
            // field runs only in the else branch.
            if (!File.Exists("CCSettings.xml"))
            {
                clsSettings settings = new clsSettings();
                settings.CreateSettingsFile();
            }
            else clsSettings.LoadSettings();

            if (clsSettings.enable_cut) btnWorkshop.Visibility = Visibility.Visible;
            else btnWorkshop.Visibility = Visibility.Collapsed;

            worker.WorkerReportsProgress = true;
            worker.DoWork += worker_DoWork;
            worker.ProgressChanged += worker_ProgressChanged;
            worker.RunWorkerCompleted += worker_RunWorkerCompleted;

            workerBLF.WorkerReportsProgress = true;
            workerBLF.DoWork += workerBLF_DoWork;
            workerBLF.ProgressChanged += worker_ProgressChanged;
            workerBLF.RunWorkerCompleted += worker_RunWorkerCompleted;

            workerCRC.WorkerReportsProgress = true;
            workerCRC.ProgressChanged += worker_ProgressChanged;
            workerCRC.RunWorkerCompleted += worker_RunWorkerCompleted;
            workerCRC.DoWork += workerCRC_DoWork;

            workerWS.WorkerReportsProgress = true;
            workerWS.ProgressChanged += worker_ProgressChanged;
            workerWS.RunWorkerCompleted += worker_RunWorkerCompleted;
            workerWS.DoWork += workerWS_DoWork;
        }
        /// <summary>
        /// Opens a .can file and indexes its first and last time records to set up the slider.
        /// Settings are reloaded first so that idtimemess matches the current configuration.
        /// </summary>
        private void button1_Click(object sender, RoutedEventArgs e) //Ќажати на кнопку - Ўурфануть файл - с пол€ми определени€ смещений
        {
            clsSettings.LoadSettings();
            // For example, a configured IDTimeMess of 800 gives 100.
            idtimemess = Convert.ToUInt32(clsSettings.IDTimeMess) >> 3;
            // Both counters must be zero before startread, because callbackindexing sends a time
            // record to the start fields only while count is 0.
            count = 0; datemesscount = 0; // - сколько нужно загрузить байт и сколько засечь 
            openfile();
            startread(); // читаем блок
            Trace.WriteLine(datemesscount.ToString());
            slider.LowerValue = slider.Minimum;
            slider.UpperValue = slider.Maximum;
        }
        /// <summary>
        /// A cancelled dialog changes nothing; on success all derived names, the size label, the
        /// button states and the address boxes are refreshed.
        /// </summary>
        private void openfile() // ƒиалоговое окно дл€ выбора файла
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.DefaultExt = ".can";
            dlg.Filter = "CAN files (.can)|*.can";
            dlg.RestoreDirectory = true;
            if (dlg.ShowDialog() == true)
            {
                CANfilename = dlg.FileName;
                // Remove(Length - 4, 4) drops the four-character extension, so "log.can" gives
                // "log.asc", "log.blf", "log_CRC.txt" and the base name "log_CAN".
                ASCfilename = CANfilename.Remove(CANfilename.Length - 4, 4) + ".asc";
                BLFfilename = CANfilename.Remove(CANfilename.Length - 4, 4) + ".blf";
                CRCfilename = CANfilename.Remove(CANfilename.Length - 4, 4) + "_CRC.txt";
                WSfilename = CANfilename.Remove(CANfilename.Length - 4, 4) + "_CAN";
                label.Content = dlg.FileName;
                filelength = new System.IO.FileInfo(dlg.FileName).Length;
                // Above 1 MiB the size is shown in MB with two decimals; for example, 3145728
                // bytes shows as 3.00MB.
                if (filelength > 1024 * 1024)
                {
                    filelengthstr = (filelength / 1048576.0).ToString("F2") + "MB";
                    label.Content += Environment.NewLine + "Size: " + filelengthstr;
                }
                else label.Content += Environment.NewLine + "Size: " + filelength.ToString() + " Bytes";
                // Integer division: a 3 MiB file gives 6, so BinarySearch probes block indices 0
                // to 6, the last of which starts at the end of the file.
                blocks = filelength / mpage;
                label.Visibility = Visibility.Visible;
                // These buttons are enabled only here, so the operations that first close mbr
                // cannot be started before a file has been opened.
                button.IsEnabled = true;
                button2.IsEnabled = true;
                button3.IsEnabled = true;
                button4.IsEnabled = true;
                btnCheckCRC.IsEnabled = true;
                btnWorkshop.IsEnabled = true;
                pbStatus.Value = 0;
                txtBoxAddressFrom.Text = (0).ToString();
                // The end box starts at the file length in hex, so an unchanged single-file cut
                // covers the whole file.
                txtBoxAddressTo.Text = filelength.ToString("X");
            }
        }
        /// <summary>
        /// Reads the first block and then the last block of the file and runs callbackindexing on
        /// each. slider.Minimum therefore comes from the first time record in the file, and
        /// slider.Maximum from the last time record found, which is normally in the final block.
        /// </summary>
        private void startread() //„тение CAN файла - матери всех операций
        {
            try
            {
                // For a file shorter than one block, pos is clamped to 0 and the second pass reads
                // the same bytes again.
                Int64 pos = filelength - mpage;
                if (pos < 0) pos = 0;
                mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));
                arrtmp = mbr.ReadBytes(mpage);
                callbackindexing();
                mbr.BaseStream.Position = pos;
                // ReadBytes returns fewer bytes for a short file, so mpage shrinks to that length
                // to make the next Read fit the array.
                if (arrtmp.Length < mpage)
                {
                    mpage = arrtmp.Length;
                }
                mbr.BaseStream.Read(arrtmp, 0, mpage);
                callbackindexing();
                mbr.Close();
                // BinarySearch and WriteCutFiles depend on mpage being the full block size again.
                mpage = 524288;
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }
        /// <summary>
        /// Walks arrtmp in 16-byte steps and treats any record with 14 in the high nibble of byte 3
        /// as a Unix time record. While count is 0, the first such record sets the start box and
        /// slider.Minimum; every later one overwrites the end box and slider.Maximum, so the last
        /// one wins.
        /// </summary>
        private void callbackindexing() // Callback
        {
            int I1 = 0; // - позици€
            int ID_CAN = 0;
            int ID_CAN_old = 0;
            bool isRewrited = false;
            for (I1 = 0; I1 <= arrtmp.Length; I1 += MIN_SOCK_CAN_PACKET)
            {
                if (I1 + 4 > arrtmp.Length) break;
                int dlc = arrtmp[I1 + 3] >> 4;
                UInt16 idcanobject = BitConverter.ToUInt16(arrtmp, I1 + 4);                
                // Takes ten bits starting at bit 18 of the record's first 32-bit word; for
                // example, a word of 0x00C40000 gives (0x00C40000 >> 18) & 1023 = 49.
                ID_CAN = (int)(BitConverter.ToUInt32(arrtmp, I1) >> 18) & 1023;
                // Before the first time record is found, a drop in this value from one record to
                // the next sets isRewrited. Every time record after that point in this call is
                // moved back one second.
                if ((count == 0) && (ID_CAN_old > ID_CAN))                
                    isRewrited = true;                
                ID_CAN_old = ID_CAN;

                if (dlc == 14)
                {
                    // Seconds since the Unix epoch, read from bytes 4 to 7 in the machine's byte
                    // order by BitConverter.
                    DateTime date = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
                    UInt32 unix_timestamp = BitConverter.ToUInt32(arrtmp, I1 + 4);
                    date = date.AddSeconds(unix_timestamp);
                    if (isRewrited)
                        date = date.AddSeconds(-1);
                    try
                    {
                        datemesscount++;
                        if (count == 0)
                        {
                            count++;
                            // Dispatcher.Invoke is synchronous, so the UI is updated before
                            // scanning continues. The slider stores the time as ToBinary, which
                            // also keeps the UTC kind.
                            this.Dispatcher.Invoke(
                                System.Windows.Threading.DispatcherPriority.Normal,
                                new Action(() =>
                                {
                                    textBox.Text = date.ToLongDateString() + date.ToLongTimeString();
                                })
                                );
                            this.Dispatcher.Invoke(
                                System.Windows.Threading.DispatcherPriority.Normal,
                                new Action(() =>
                                {
                                    slider.Minimum = date.ToBinary();
                                })
                                );
                        }
                        else
                        {
                            this.Dispatcher.Invoke(
                                System.Windows.Threading.DispatcherPriority.Normal,
                                new Action(() =>
                                {
                                    textBox1.Text = date.ToLongDateString() + date.ToLongTimeString();
                                })
                                );
                            this.Dispatcher.Invoke(
                                System.Windows.Threading.DispatcherPriority.Normal,
                                new Action(() =>
                                {
                                    slider.Maximum = date.ToBinary();
                                })
                                );
                        }
                    }
                    catch { }
                }
            }
        }       
        private void StackPanel_PreviewMouseMove(object sender, MouseEventArgs e) //ƒвигаем ползунки и получаем новую дату и время
        {
            // The selected times are refreshed only here. searchoffsets and WriteCutFiles read
            // datetmps and datetmpe.
            datetmps = DateTime.FromBinary(Convert.ToInt64(slider.LowerValue));
            textBox2.Text = datetmps.ToLongDateString() + datetmps.ToLongTimeString();
            datetmpe = DateTime.FromBinary(Convert.ToInt64(slider.UpperValue));
            textBox3.Text = datetmpe.ToLongDateString() + datetmpe.ToLongTimeString();
            // The address boxes appear only when both thumbs sit at the ends and one output file
            // is chosen. button_Click and WriteCutFiles test this visibility.
            if ((slider.LowerValue == slider.Minimum) && (slider.UpperValue == slider.Maximum) && (comboBox.SelectedIndex == 0))
            {
                txtBoxAddressFrom.Visibility = Visibility.Visible;
                txtBoxAddressTo.Visibility = Visibility.Visible;
                lblAddressFrom.Visibility = Visibility.Visible;
                lblAddressTo.Visibility = Visibility.Visible;
            }
            else
            {
                txtBoxAddressFrom.Visibility = Visibility.Collapsed;
                txtBoxAddressTo.Visibility = Visibility.Collapsed;
                lblAddressFrom.Visibility = Visibility.Collapsed;
                lblAddressTo.Visibility = Visibility.Collapsed;
            }
        }
        /// <summary>
        /// The ASC, BLF, CRC and workshop buttons follow one pattern: reload settings, stamp
        /// copytime for the final duration message, disable every button and start the worker;
        /// worker_RunWorkerCompleted enables them again. With the buttons disabled, RunWorkerAsync
        /// is not called on a worker that is still busy, which would throw.
        /// </summary>
        private void Button2_Click(object sender, RoutedEventArgs e) // кнопка "ASC"
        {
            clsSettings.LoadSettings();
            copytime = DateTime.Now;
            button1.IsEnabled = false;
            button.IsEnabled = false;
            button2.IsEnabled = false;
            button3.IsEnabled = false;
            button4.IsEnabled = false;
            btnCheckCRC.IsEnabled = false;
            btnWorkshop.IsEnabled = false;
            worker.RunWorkerAsync();
        }
        private void Button4_Click(object sender, RoutedEventArgs e) // кнопка "BLF"
        {
            clsSettings.LoadSettings();
            copytime = DateTime.Now;
            button1.IsEnabled = false;
            button.IsEnabled = false;
            button2.IsEnabled = false;
            button3.IsEnabled = false;
            button4.IsEnabled = false;
            btnCheckCRC.IsEnabled = false;
            btnWorkshop.IsEnabled = false;
            workerBLF.RunWorkerAsync();
        }
        /// <summary>
        /// Shared by all four workers; it runs on the UI thread and re-enables every button whether
        /// the job succeeded or threw.
        /// </summary>
        void worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e) {
            button1.IsEnabled = true;
            button.IsEnabled = true;
            button2.IsEnabled = true;
            button3.IsEnabled = true;
            button4.IsEnabled = true;
            btnCheckCRC.IsEnabled = true;
            btnWorkshop.IsEnabled = true;
        }
        /// <summary>
        /// DoWork runs on a pool thread, so the job methods read slider values only through the
        /// Dispatcher.
        /// </summary>
        void worker_DoWork(object sender, DoWorkEventArgs e) {
            converttoasc();
        }
        void workerBLF_DoWork(object sender, DoWorkEventArgs e) {
            converttoblf();
        }
        void workerCRC_DoWork(object sender, DoWorkEventArgs e) {
            CheckCRC();
        }
        void workerWS_DoWork(object sender, DoWorkEventArgs e) {
            CutAllCAN();
        }
        /// <summary>
        /// ReportProgress receives the file position as a fraction multiplied by 10000, so values
        /// run from 0 to 10000 rather than 0 to 100; half the file gives 5000.
        /// </summary>
        void worker_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            pbStatus.Value = e.ProgressPercentage;
        }

        /// <summary>
        /// Opens the analysis window with the current file names; settings are reloaded first.
        /// </summary>
        private void Button3_Click(object sender, RoutedEventArgs e) // кнопка "˜итать файл»" - анализ по каждому ID - перебор столько сколько наделает ID
        {
            clsSettings.LoadSettings();
            frmAnalyzeCAN analyzeWindow = new frmAnalyzeCAN();
            analyzeWindow.CANfilename = CANfilename;
            analyzeWindow.ASCfilename = ASCfilename;
            analyzeWindow.BLFfilename = BLFfilename;
            analyzeWindow.Show();
        }
        private void winSettings_closed(object sender, EventArgs e) {
            clsSettings.LoadSettings();
            if (clsSettings.enable_cut) btnWorkshop.Visibility = Visibility.Visible;
            else btnWorkshop.Visibility = Visibility.Collapsed;
        }
        /// <summary>
        /// The Closed handler reloads settings, so a change to enable_cut shows or hides the
        /// workshop button at once.
        /// </summary>
        private void MenuItem_Click(object sender, RoutedEventArgs e) {
            windowSettings settingsWindow = new windowSettings();
            settingsWindow.Top = this.Top;
            settingsWindow.Left = this.Left;
            settingsWindow.Show();
            settingsWindow.Closed += winSettings_closed;
        }
        private void btnCheckCRC_Click(object sender, RoutedEventArgs e) //  нопка "ѕроверка CRC"
        {
            clsSettings.LoadSettings();
            copytime = DateTime.Now;
            button1.IsEnabled = false;
            button.IsEnabled = false;
            button2.IsEnabled = false;
            button3.IsEnabled = false;
            button4.IsEnabled = false;
            btnCheckCRC.IsEnabled = false;
            btnWorkshop.IsEnabled = false;
            workerCRC.RunWorkerAsync();
        }
        /// <summary>
        /// Turns the thumb times into byte offsets. A thumb at its end maps straight to 0 or
        /// filelength; otherwise the start is searched one second earlier and the end one second
        /// later, so a start of 12:00:05 searches 12:00:04 and widens the range by a second on each
        /// side.
        /// </summary>
        private void searchoffsets() //Ќаходим смещени€,   екущие границы слайдера - точка прив€зки
        {
            if (slider.LowerValue == slider.Minimum) // проверка левого ползунка
                offs = 0;
            else{
                // The special cases for second 0 and 59 keep the constructor argument within 0 to
                // 59, which DateTime would otherwise reject with an exception. Rebuilding from the
                // fields also drops any sub-second part.
                if (datetmps.Second == 0)
                    offs = BinarySearch(new DateTime(datetmps.Year, datetmps.Month, datetmps.Day, datetmps.Hour, datetmps.Minute, datetmps.Second), 0, blocks, true);
                else offs = BinarySearch(new DateTime(datetmps.Year, datetmps.Month, datetmps.Day, datetmps.Hour, datetmps.Minute, datetmps.Second - 1), 0, blocks, true);
            }
            if (slider.UpperValue == slider.Maximum) offe = filelength;
            else
            {
                if (datetmpe.Second == 59)
                    offe = BinarySearch(new DateTime(datetmpe.Year, datetmpe.Month, datetmpe.Day, datetmpe.Hour, datetmpe.Minute, datetmpe.Second), 0, blocks, false);
                else offe = BinarySearch(new DateTime(datetmpe.Year, datetmpe.Month, datetmpe.Day, datetmpe.Hour, datetmpe.Minute, datetmpe.Second + 1), 0, blocks, false);
            }
        }        

        private void txtBoxAddress_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            e.Handled = !IsTextAllowed(e.Text);
        }

        /// <summary>
        /// The setting is reloaded and checked again, so with cutting disabled the click only shows
        /// a message.
        /// </summary>
        private void btnWorkshop_Click(object sender, RoutedEventArgs e) { // кнопка "ѕодготовка CAN дл€ Ц–рсэ"
            clsSettings.LoadSettings();
            if (clsSettings.enable_cut) {
                copytime = DateTime.Now;
                button1.IsEnabled = false;
                button.IsEnabled = false;
                button2.IsEnabled = false;
                button3.IsEnabled = false;
                button4.IsEnabled = false;
                btnCheckCRC.IsEnabled = false;
                btnWorkshop.IsEnabled = false;
                workerWS.RunWorkerAsync();
            }else
                MessageBox.Show("Включите эту функцию в настройках", "Что-то не так");
        }

        /// <summary>
        /// Returns true when no disallowed run is found; the empty string is allowed.
        /// </summary>
        private static bool IsTextAllowed(string text)
        {
      
            return !_regex.IsMatch(text);
        }        

        /// <summary>
        /// Binary search over block indices left..right for the first BCD time record at or after
        /// searchedValue. Each probe reads block middle at middle * mpage, zero-fills whatever lies
        /// past the end of the file and scans it. The result is middle * mpage + I1; for example,
        /// block 2 with I1 = 4096 gives 1052672. When the match is not exact, the thumb chosen by
        /// flag (true for the start) moves to the time actually found. Returns -1 when stepping
        /// back passes block 0.
        /// </summary>
        private long BinarySearch(DateTime searchedValue, long left, long right, bool flag) //Ѕинарный поиск с контролем времени.
        {
            int I1 = 0;
            mbr.Close();
            // After startread has read a small file, arrtmp can be shorter than a block, so it is
            // sized back to a full block.
            System.Array.Resize(ref arrtmp, mpage);
            mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));
            while (left <= right)
            {
                int stepsBack = 0;
                datetmp = new DateTime();
                long middle = (left + right) / 2;
                while (datetmp == new DateTime())
                {
                    // Stepping back below block 0 means no block from the probe down to the start
                    // holds a time record, so the search gives up with -1.
                    if (middle < 0) { mbr.Close(); return -1; }
                    mbr.BaseStream.Position = (middle) * mpage;
                    int nread = mbr.BaseStream.Read(arrtmp, 0, mpage);
                    // Zero-filling matters for the last block. Zeroed records have 0 in the high
                    // nibble of byte 3, so they never match a time record, and stale bytes from
                    // the previous probe cannot be matched again.
                    System.Array.Clear(arrtmp, nread, mpage - nread);
                    I1 = searchoffsetfromdate(searchedValue);
                    // -1 means the block has no valid time record at or after the target. The
                    // search steps one block back, and stepsBack counts the steps. The inner loop ends
                    // once any time record has been decoded, even from a block that returned -1.
                    if (I1 == -1) { middle--; I1 = 0; stepsBack++; }
                }
                // Stops once the range is at most one block wide after a step back, or when right
                // is 0; the current middle block and I1 are then taken as the answer.
                if ((right - left <= 1 && stepsBack >= 1) || right == 0)
                {
                    if (datetmp != searchedValue)
                    {
                        if (flag)
                        {
                            datetmps = datetmp;
                            slider.LowerValue = datetmps.ToBinary();
                        }
                        else
                        {
                            datetmpe = datetmp;
                            slider.UpperValue = datetmpe.ToBinary();
                        }
                    }
                    return (middle) * mpage + I1;
                }
                // An exact match to the second returns at once; otherwise only the half that can
                // still hold the target is kept.
                if (searchedValue == datetmp) { mbr.Close(); return (middle) * mpage + I1; }
                if (searchedValue < datetmp)
                {
                    // middle can sit on the bound when the range is one block wide; the bound is
                    // then set to the midpoint of left and right instead.
                    if (middle >= right) right = (left + right) / 2;
                    else right = (middle - 1);
                }
                else
                {
                    if (middle <= left) left = (left + right) / 2;
                    else left = (middle + 1);
                }
            }
            mbr.Close();
            return -1;
        }
        /// <summary>
        /// Scans the block for the first time record whose time is at or after searchedate and
        /// returns its offset within the block, or -1. Such a record has the configured identifier
        /// in bytes 4 to 5 and 8 in the high nibble of byte 3. Its bytes 8 to 15 carry BCD fields:
        /// second in byte 9, minute in 10, hour in 11, day in 13, month in 14 and year minus 2000
        /// in 15. datetmp is left at the last time decoded, even when -1 is returned.
        /// </summary>
        private int searchoffsetfromdate(DateTime searchedate)  //„итает блок сегментов по 512KB внутри него ищет первые метки времени
        {
            int I1 = 0;
            while (I1 <= arrtmp.Length)
            {
                if (I1 + 4 > arrtmp.Length) break;
                int dlc = arrtmp[I1 + 3] >> 4;
                UInt16 idcanobject = BitConverter.ToUInt16(arrtmp, I1 + 4);
                if ((idcanobject == idtimemess) && (dlc == 8)){    // ј здесь ищем время
                    byte[] timedate = new byte[8];               //2012 11 02 13 56 03 Ч возможно в этом формате приходит инфа о времени
                    Array.Copy(arrtmp, I1 + 8, timedate, 0, 8);  //- копируем 8 байт из массива arrtmp начина€ с позиции (маркер)
                    byte year = hex_to_byte(timedate[7]);              //к каждому байту hex_to_byte - конвертирует Hex в мой формат отображени€
                    byte month = hex_to_byte(timedate[6]);
                    byte day = hex_to_byte(timedate[5]);
                    // A zero month or day would make the DateTime constructor throw, so such
                    // records are skipped early; other impossible values, such as a BCD month of
                    // 0x13, are caught below and skipped.
                    if ((month == 0) || (day == 0)) { I1 += MIN_SOCK_CAN_PACKET; continue; }
                    byte hour = hex_to_byte(timedate[3]);
                    byte min = hex_to_byte(timedate[2]);
                    byte sec = hex_to_byte(timedate[1]);

                    try
                    {
                        // The decoded year n becomes 2000 + n; hex_to_byte never returns more than
                        // 165, so the year stays within 2000 to 2165.
                        DateTime data = new DateTime(2000 + ((year) & 255), month, day, hour, min, sec);
                        datetmp = data;
                        if ((datetmp == searchedate) || (searchedate < datetmp))                            
                            return I1;                        
                    }
                    catch { }
                }                       
                I1 += MIN_SOCK_CAN_PACKET;
            }
            return -1;
        }
        /// <summary>
        /// Converts the whole file to text. It writes a four-line header, then hands 4096-byte
        /// chunks (256 records) to clsCANFile.ByteToStr and appends what each call returns.
        /// clsCANFile is initialised with the rounded start time, and its counters are traced when
        /// the job ends.
        /// </summary>
        private void converttoasc() {
            // Closes the shared reader, which a search may have left open, before the file is
            // opened again below.
            mbr.Close();
            string ASCfilename1 = ASCfilename;
            try {
                // The StreamWriter below appends, so the old output is deleted first to start from
                // an empty file.
                if (File.Exists(ASCfilename1))
                    File.Delete(ASCfilename1);

                long pos = 0;
                long sizearr = 4096;
                string str = "";
                byte[] arrtmp1 = new byte[0];
                System.Array.Resize(ref arrtmp1, Convert.ToInt32(sizearr));
                DateTime datetmp = new DateTime();
                // Slider values can be read only on the UI thread, so the worker fetches
                // slider.Minimum through a synchronous Dispatcher.Invoke.
                this.Dispatcher.Invoke(
                    System.Windows.Threading.DispatcherPriority.Normal,
                    new Action(() =>
                    {
                        datetmp = DateTime.FromBinary(Convert.ToInt64(slider.Minimum));
                    })
                    );
                // Rounds to the nearest whole second. The time was stored in a double slider
                // value, which at this size is precise only to about a thousand ticks, so
                // 12:00:04.9999999 becomes 12:00:05.
                const long m = TimeSpan.TicksPerSecond;
                long halfM = m / 2;
                long roundedTicks = ((datetmp.Ticks + halfM) / m) * m;
                datetmp = new DateTime(roundedTicks);

                mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));

                // The header line uses the en-GB culture: abbreviated day and month names, 12-hour
                // time with milliseconds, then am or pm in lower case and the year.
                str = "date " + datetmp.ToString("ddd MMM dd hh':'mm':'ss'.'fff ", CultureInfo.CreateSpecificCulture("en-GB")) +
                    datetmp.ToString("tt yyyy", CultureInfo.CreateSpecificCulture("en-GB")).ToLower();
                StreamWriter sw = new StreamWriter(ASCfilename1, true);
                sw.WriteLine(str);
                sw.WriteLine("base hex  timestamps absolute");
                sw.WriteLine("internal events logged");
                sw.WriteLine("// version 12.0.0");
                time = 0;
                sec = 0;
                clsCANFile.Init(datetmp);
                clsCANFile.dt_start_log = datetmp;
                // Each pass remembers pos, shrinks the buffer for the final partial chunk so
                // ByteToStr sees only real bytes, and sets the position to pos + sizearr
                // explicitly.
                while (mbr.BaseStream.Position < mbr.BaseStream.Length) {
                    worker.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                    pos = mbr.BaseStream.Position;
                    if ((mbr.BaseStream.Position + sizearr) > mbr.BaseStream.Length) {
                        sizearr = mbr.BaseStream.Length - mbr.BaseStream.Position;
                        System.Array.Resize(ref arrtmp1, Convert.ToInt32(sizearr));
                    }
                    mbr.BaseStream.Read(arrtmp1, 0, Convert.ToInt32(sizearr));
                    sw.Write(clsCANFile.ByteToStr(arrtmp1));
                    mbr.BaseStream.Position = pos + sizearr;
                }
                worker.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                mbr.Close();
                sw.Close();
            }
            catch (Exception e) {
                MessageBox.Show(e.Message, "Error!");
            }
            finally {
                Trace.WriteLine("CRC OK - "+clsCANFile.CRC8_counter[0].ToString() + 
                    "\nCRC BAD - "+ clsCANFile.CRC8_counter[1].ToString() + 
                    "\nDLC errors - " + clsCANFile.DLCerr_counter.ToString());
                CRC8_counter[0] = 0; CRC8_counter[1] = 0;
                MessageBox.Show("Конвертирование файла завершено за " + DateTime.Now.Subtract(copytime).TotalSeconds.ToString() + " секунд!", "Отличные новости");                
            }
        }
        /// <summary>
        /// Uses the same chunk loop as converttoasc but writes a BLF file through the native
        /// library. The measurement start time is set only if BLSetApplication succeeded, and write
        /// options only if the start time was set; clsCANFile.ByteToBLF then writes each 4096-byte
        /// chunk through the handle.
        /// </summary>
        private void converttoblf() {
            mbr.Close();            
            string BLFfilename1 = BLFfilename;           
            try {
                LPSYSTEMTIME startTime;                
                long pos = 0;
                long sizearr = 4096;                
                byte[] arrtmp1 = new byte[0];
                Array.Resize(ref arrtmp1, Convert.ToInt32(sizearr));
                IntPtr handle = BLCreateFile(BLFfilename1, 0x40000000);
                // A zero handle is only traced; the calls below still receive it.
                if (handle == IntPtr.Zero) Trace.WriteLine("Ошибка создания BLF-файла!");

                DateTime datetmp = new DateTime();
                this.Dispatcher.Invoke(
                    System.Windows.Threading.DispatcherPriority.Normal,
                    new Action(() =>
                    {
                        datetmp = DateTime.FromBinary(Convert.ToInt64(slider.Minimum));
                    })
                    );
                const long m = TimeSpan.TicksPerSecond;
                long halfM = m / 2;
                long roundedTicks = ((datetmp.Ticks + halfM) / m) * m;
                datetmp = new DateTime(roundedTicks);

                mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));
                bool bSetName = BLSetApplication(handle, 6, 1, 0, 1);
                startTime.wYear = (ushort)(datetmp.Year);
                startTime.wMonth = (ushort)(datetmp.Month);
                startTime.wDayOfWeek = (ushort)(datetmp.DayOfWeek);
                startTime.wDay = (ushort)(datetmp.Day);
                startTime.wHour = (ushort)(datetmp.Hour);
                startTime.wMinute = (ushort)(datetmp.Minute);
                startTime.wSecond = (ushort)(datetmp.Second);
                startTime.wMilliseconds = (ushort)(datetmp.Millisecond);
                bool bSetTime;
                if (bSetName)
                    bSetTime = BLSetMeasurementStartTime(handle, ref startTime);
                else
                    bSetTime = false;

                if (bSetTime)
                    BLSetWriteOptions(handle, 6, 0);                

                clsCANFile.Init(datetmp);
                while (mbr.BaseStream.Position < mbr.BaseStream.Length) {
                    workerBLF.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                    pos = mbr.BaseStream.Position;
                    if ((mbr.BaseStream.Position + sizearr) > mbr.BaseStream.Length) {
                        sizearr = mbr.BaseStream.Length - mbr.BaseStream.Position;
                        Array.Resize(ref arrtmp1, Convert.ToInt32(sizearr));
                    }
                    mbr.BaseStream.Read(arrtmp1, 0, Convert.ToInt32(sizearr));
                    clsCANFile.ByteToBLF(arrtmp1, ref handle);
                    mbr.BaseStream.Position = pos + sizearr;
                }
                workerBLF.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                mbr.Close();
                // The handle is closed only when the loop finishes without an exception.
                BLCloseHandle(handle);
                Console.WriteLine("BLF-файл успешно создан!");
            }
            catch (Exception e) {
                MessageBox.Show(e.Message, "Error!");
            }
            finally {
                Trace.WriteLine("CRC OK - " + clsCANFile.CRC8_counter[0].ToString() +
                    "\nCRC BAD - " + clsCANFile.CRC8_counter[1].ToString() +
                    "\nDLC errors - " + clsCANFile.DLCerr_counter.ToString());
                CRC8_counter[0] = 0; CRC8_counter[1] = 0;
                MessageBox.Show("Конвертирование файла завершено за " + DateTime.Now.Subtract(copytime).TotalSeconds.ToString() + " секунд!", "Отличные новости");
            }
        }
        /// <summary>
        /// Copies the byte range offs..offe into SelectedIndex + 1 files, split by whole records.
        /// messcount = (offe - offs) / 16, blocksize = messcount / files, file i starts at offs + i
        /// * blocksize * 16, and the last file runs to offe and takes any remainder. For example,
        /// offs 0 and offe 4816 split into three files give 301 records, a blocksize of 100 and the
        /// ranges 0..1600, 1600..3200 and 3200..4816.
        /// </summary>
        private void WriteCutFiles() { // «аписываем блок  - диапазоны вычислены заранее
            try {
                long pos = 0;
                // Copies go through a 1 MiB buffer; the last read of a range is shortened so that
                // no byte past bendpos is copied.
                long sizearr = mpage*2;
                string bname = "";
                Array.Resize(ref arrtmp1, Convert.ToInt32(sizearr));
                mbr.Close();

                mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));
                messcount = (offe - offs) / MIN_SOCK_CAN_PACKET;
                blocksize = messcount / (comboBox.SelectedIndex + 1);
                for (int i = 0; i <= comboBox.SelectedIndex; i++) {                                        
                    // With the address boxes in play and text in either box, a single file is
                    // named by its hex start and end offsets. Otherwise a single file is named by
                    // the two times with colons replaced by dots, and multiple files are numbered
                    // _1, _2 and so on.
                    if(txtBoxAddressFrom.Visibility == Visibility.Visible || txtBoxAddressTo.Visibility == Visibility.Visible)
                    {
                        if(txtBoxAddressFrom.Text.Length > 0 || txtBoxAddressTo.Text.Length > 0)
                        {
                            if (comboBox.SelectedIndex == 0) bname = CANfilename.Remove(CANfilename.Length - 4, 4) + 
                                        "_" + offs.ToString("X")+"_"+ offe.ToString("X") +
                                        ".CAN";
                            else bname = CANfilename.Remove(CANfilename.Length - 4, 4) + "_" + (i + 1).ToString() + ".CAN";
                        }
                        else
                        {
                            if (comboBox.SelectedIndex == 0) bname = CANfilename.Remove(CANfilename.Length - 4, 4) + 
                                    "_" + datetmps.ToShortDateString() + "." + datetmps.ToLongTimeString().Replace(':','.') +
                                    "-" + datetmpe.ToShortDateString() + "." + datetmpe.ToLongTimeString().Replace(':', '.') +
                                    ".CAN";
                            else bname = CANfilename.Remove(CANfilename.Length - 4, 4) + "_" + (i + 1).ToString() + ".CAN";
                        }                        
                    }
                    else
                    {
                        if (comboBox.SelectedIndex == 0) bname = CANfilename.Remove(CANfilename.Length - 4, 4) + 
                                    "_" + datetmps.ToShortDateString() + "." + datetmps.ToLongTimeString().Replace(':', '.') +
                                    "-" + datetmpe.ToShortDateString() + "." + datetmpe.ToLongTimeString().Replace(':', '.') +
                                    ".CAN";
                        else bname = CANfilename.Remove(CANfilename.Length - 4, 4) + "_" + (i + 1).ToString() + ".CAN";
                    }
                    
                    try {
                        long bendpos = new long();
                        if (i == comboBox.SelectedIndex)
                            bendpos = offe;
                        else bendpos = offs + (i + 1) * blocksize * MIN_SOCK_CAN_PACKET;
                        StreamWriter sw = new StreamWriter(bname, false);
                        // Each file seeks to its own computed start instead of continuing from
                        // where the previous copy stopped.
                        mbr.BaseStream.Position = offs + (i * blocksize * MIN_SOCK_CAN_PACKET);
                        while (mbr.BaseStream.Position < bendpos) {                            
                                pos = mbr.BaseStream.Position;
                                if ((mbr.BaseStream.Position + sizearr) > bendpos) {
                                    sizearr = bendpos - mbr.BaseStream.Position;
                                }
                                mbr.BaseStream.Read(arrtmp1, 0, Convert.ToInt32(sizearr));
                                // The bytes go straight to BaseStream, so no text encoding touches
                                // them; append is false, so an existing file of that name is
                                // overwritten.
                                sw.BaseStream.Write(arrtmp1, 0, Convert.ToInt32(sizearr));
                                mbr.BaseStream.Position = pos + sizearr;                         
                        }
                        sw.Close();
                    }catch (Exception e) {
                        MessageBox.Show(e.Message, "Error!");
                    }
                }                
                mbr.Close();
            }
            catch (Exception e) {
                MessageBox.Show(e.Message, "Error!");
            }
            finally {
                // The completion message is shown even after a failure.
                MessageBox.Show("Обрезка файла завершена за " + DateTime.Now.Subtract(copytime).TotalSeconds.ToString() + " секунд!", "Отличные новости");
            }           
        }
        /// <summary>
        /// Reads the byte as two BCD digits: 0x59 becomes 5 * 10 + 9 = 59. MIN_SOCK_CAN_PACKET
        /// serves here only as the value 16, and the largest result, from 0xFF, is 165, which fits
        /// in a byte.
        /// </summary>
        private byte hex_to_byte(byte hex) {
            return (Convert.ToByte((((hex / MIN_SOCK_CAN_PACKET) * 10) + (hex % MIN_SOCK_CAN_PACKET))));
        }
        /// <summary>
        /// Writes a CRC report. It starts with three fixed-width placeholder lines, appends the
        /// bad-CRC offsets and time jumps that CRCByteToStr returns chunk by chunk, and then
        /// rewinds to overwrite the placeholders with the real counts and percentages.
        /// </summary>
        private void CheckCRC() { //¬озможно тоже не самый хороший вариант кодировани€ но здесь происходит проверка CRC 
                                  //по таблице с расчетом Etherneta
            mbr.Close();
            string CRCfilename1 = CRCfilename;             
            try {
                if (File.Exists(CRCfilename1))
                    File.Delete(CRCfilename1);
                long pos = 0;
                long sizearr = 4096;

                byte[] arrtmp = new byte[0];
                System.Array.Resize(ref arrtmp, Convert.ToInt32(sizearr));

                DateTime datetmp = new DateTime();
                this.Dispatcher.Invoke(
                    System.Windows.Threading.DispatcherPriority.Normal,
                    new Action(() =>
                    {
                        datetmp = DateTime.FromBinary(Convert.ToInt64(slider.Minimum));
                    })
                    );

                mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));
                StreamWriter sw = new StreamWriter(CRCfilename1, true);
                // Each real line is as long as its placeholder when the counts fit in nine digits
                // (D9) and the percentages in their two-digit formats, so overwriting does not run
                // into the lines after it. With no bad records the literal "(100,0%)" is used,
                // which is exactly as long as "(00.00%)".
                sw.Write("CRC OK  - 000000000 (00.00%)\n");
                sw.Write("CRC BAD - 000000000 (00.00%)\n");
                sw.Write("DLC > 8 - 000000000 (00.0000%)\n");
                clsCANFile.Init(datetmp);
                // Counts accumulate in this window's CRC8_counter and DLCerr_counter across all
                // chunks.
                while (mbr.BaseStream.Position < mbr.BaseStream.Length) {
                    workerCRC.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                    pos = mbr.BaseStream.Position;
                    if ((mbr.BaseStream.Position + sizearr) > mbr.BaseStream.Length) {
                        sizearr = mbr.BaseStream.Length - mbr.BaseStream.Position;
                        System.Array.Resize(ref arrtmp, Convert.ToInt32(sizearr));
                    }
                    mbr.BaseStream.Read(arrtmp, 0, Convert.ToInt32(sizearr));
                    sw.Write(CRCByteToStr(arrtmp));
                    mbr.BaseStream.Position = pos + sizearr;
                }                
                workerCRC.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                // Flush empties the writer's buffer before the seek, so the writes that follow
                // land at offset 0.
                sw.Flush();
                sw.BaseStream.Position = 0;
                if (CRC8_counter[1] == 0) 
                    sw.Write("CRC OK  - " + CRC8_counter[0].ToString("D9") + " (100,0%)\n");
                else 
                    sw.Write("CRC OK  - " + CRC8_counter[0].ToString("D9") + " (" + (((double)CRC8_counter[0] / (double)(CRC8_counter[0] + CRC8_counter[1])) * 100).ToString("00.00") + "%)\n");
                sw.Write("CRC BAD - " + CRC8_counter[1].ToString("D9") + " (" + (((double)CRC8_counter[1] / (double)(CRC8_counter[0] + CRC8_counter[1])) * 100).ToString("00.00") + "%)\n");
                // DLCerr_counter holds the number of time records here, and it is divided by the
                // good-CRC count.
                sw.Write("DLC > 8 - " + DLCerr_counter.ToString("D9") + " (" + (((double)DLCerr_counter / (double)CRC8_counter[0]) * 100).ToString("00.0000") + "%)\n");
                mbr.Close();                
                sw.Close();


            }
            catch (Exception e) {
                MessageBox.Show(e.Message, "Error!");
            }
            finally {
                // Clears the shared state so the next check starts with no previous time record
                // and no leftover counts.
                prevUnixTime = new DateTime();
                Trace.WriteLine("CRC OK - "+ CRC8_counter[0].ToString()+"\nCRC BAD - "+ CRC8_counter[1].ToString()+"\nDLC errors - "+ DLCerr_counter.ToString());
                CRC8_counter[0] = 0; CRC8_counter[1] = 0; DLCerr_counter = 0;
                MessageBox.Show("Проверка CRC файла завершена за " + DateTime.Now.Subtract(copytime).TotalSeconds.ToString() + " секунд!", "Отличные новости");
            }
        }
        /// <summary>
        /// Checks each record in a chunk and returns the report lines for it. Byte 0 of a record is
        /// compared with the result of clsCANFile.CalculateCRC8_TAB; on a mismatch the record is
        /// counted and reported, and nothing more is read from it. A good record with 14 in the
        /// high nibble of byte 3 is a Unix time record and is checked for gaps.
        /// </summary>
        public string CRCByteToStr(byte[] arr) {
            int I1 = 0;
            string str = "";

            while (I1 <= arr.Length) {
                if ((I1 + MIN_SOCK_CAN_PACKET - 1) > arr.Length) break;
                if (arr[I1] == clsCANFile.CalculateCRC8_TAB(ref arr, 0, I1 + 1, 0x0F)) {
                    CRC8_counter[0]++;
                }
                else { 
                    CRC8_counter[1]++;
                    // Offsets are absolute in the file: Position already points past this chunk,
                    // so Position - arr.Length is the chunk start. For example, Position 12288 and
                    // I1 32 in a 4096-byte chunk give 8224, written as 2020.
                    str = str + (mbr.BaseStream.Position + I1 - arr.Length).ToString("X") + " - BAD CRC\n";
                    I1 += MIN_SOCK_CAN_PACKET;
                    continue;
                }
                int dlc = arr[I1 + 3] >> 4;
                if (dlc == 14) {
                    UInt32 unix_timestamp = BitConverter.ToUInt32(arr, I1 + 4);
                    DateTime date = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
                    date = date.AddSeconds(unix_timestamp);
                    DLCerr_counter++;
                    // A warning needs a previous record (year 1 means there is none yet), a
                    // different time, and a seconds value that did not advance by exactly one,
                    // where -59 allows the step from :59 to :00. So :05 followed by :08 is
                    // reported, while :59 followed by :00 and a repeated time are not.
                    if ((prevUnixTime != date ) && (prevUnixTime.Year != 1) && (((date.Second - prevUnixTime.Second) != -59)&&((date.Second - prevUnixTime.Second) != 1) )) {
                        str = str +(prevStreamPos).ToString("X") + ": " + prevUnixTime.ToLongTimeString() + " " 
                            + prevUnixTime.ToLongDateString() + " — " + (mbr.BaseStream.Position + I1 - arr.Length).ToString("X") + ": " + 
                            date.ToLongTimeString() + " " + date.ToLongDateString() + " : Unix Time messages warning\n";

                    }

                    // Stored as an absolute offset so the next warning can print where the
                    // previous time record was.
                    prevStreamPos = (mbr.BaseStream.Position + I1 - arr.Length);

                    prevUnixTime = date;
                    I1 += MIN_SOCK_CAN_PACKET;
                }
                else
                {
                    I1 += MIN_SOCK_CAN_PACKET;
                }
            }

            return str;
        }
        /// <summary>
        /// Writes a filtered copy of the file. Each 4096-byte chunk goes through WSByteToStr, which
        /// keeps only records with a matching CRC whose selector is enabled in clsSettings.Cut, and
        /// the kept bytes are written raw with a BinaryWriter.
        /// </summary>
        private void CutAllCAN() {
            mbr.Close();            
            int count1 = 0;
            string WSfilename1 = WSfilename;
            // The output name gets the 1-based position of each Element_CAN entry whose Cut value
            // is true, so entries 1 and 3 give "log_CAN_1_3.CAN". This runs before the try block,
            // so a Cut text that Boolean.Parse rejects ends the worker with that exception.
            foreach (System.Xml.Linq.XElement el in clsSettings.xdoc.Element("Table").Elements("Element_CAN")) {
                count1++;
                if (Boolean.Parse(el.Element("Cut").Value)) WSfilename1 = WSfilename1 + "_" + count1.ToString();
            }
            WSfilename1 = WSfilename1 + ".CAN";
            try {
                if (File.Exists(WSfilename1))
                    File.Delete(WSfilename1);
                long pos = 0;
                long sizearr = 4096;

                byte[] arrtmp = new byte[0];
                System.Array.Resize(ref arrtmp, Convert.ToInt32(sizearr));

                DateTime datetmp = new DateTime();
                this.Dispatcher.Invoke(
                    System.Windows.Threading.DispatcherPriority.Normal,
                    new Action(() =>
                    {
                        datetmp = DateTime.FromBinary(Convert.ToInt64(slider.Minimum));
                    })
                    );

                mbr = new BinaryReader(File.Open(CANfilename, FileMode.Open));
                // FileMode.Create truncates any existing file; the delete above has already
                // removed it.
                FileStream vs = new FileStream(WSfilename1, FileMode.Create);
                BinaryWriter sw = new BinaryWriter(vs);
                clsCANFile.Init(datetmp);
                while (mbr.BaseStream.Position < mbr.BaseStream.Length) {
                    workerWS.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                    pos = mbr.BaseStream.Position;
                    if ((mbr.BaseStream.Position + sizearr) > mbr.BaseStream.Length) {
                        sizearr = mbr.BaseStream.Length - mbr.BaseStream.Position;
                        System.Array.Resize(ref arrtmp, Convert.ToInt32(sizearr));
                    }
                    mbr.BaseStream.Read(arrtmp, 0, Convert.ToInt32(sizearr));
                    sw.Write(WSByteToStr(arrtmp));
                    mbr.BaseStream.Position = pos + sizearr;
                }
                workerWS.ReportProgress((int)(((float)mbr.BaseStream.Position / (float)filelength) * 10000));
                mbr.Close();
                sw.Close();
                vs.Close();
            }
            catch (Exception e) {
                MessageBox.Show(e.Message, "Error!");
            }
            finally {
                prevUnixTime = new DateTime();                
                MessageBox.Show("Подготовка .CAN файла завершена за " + DateTime.Now.Subtract(copytime).TotalSeconds.ToString() + " секунд!", "Отличные новости");
            }
        }
        /// <summary>
        /// Returns a compacted copy of the chunk. arr_buff starts as long as the input and shrinks
        /// by 16 for each dropped record, while kept records are copied to position j, so for a
        /// chunk of whole records the result holds exactly the kept records in their original
        /// order.
        /// </summary>
        public byte[] WSByteToStr(byte[] arr) {
            byte[] arr_buff = new byte[0];
            int I1 = 0;
            int j = 0;
            bool flag_ide = false;
            System.Array.Resize(ref arr_buff, arr.Length);
            while (I1 <= arr.Length) {
                if ((I1 + MIN_SOCK_CAN_PACKET - 1) > arr.Length) break;
                if (arr[I1] == clsCANFile.CalculateCRC8_TAB(ref arr, 0, I1 + 1, 0x0F)) {
                    CRC8_counter[0]++;
                }
                else {
                    CRC8_counter[1]++;
                    // j does not advance for a dropped record, so the next kept record takes its
                    // place.
                    System.Array.Resize(ref arr_buff, arr_buff.Length - MIN_SOCK_CAN_PACKET);
                    I1 += MIN_SOCK_CAN_PACKET;
                    continue;
                }
                // The top bit of the record's second 32-bit word sets flag_ide.
                if (BitConverter.ToUInt32(arr, I1 + 4) >> 31 != 0)
                    flag_ide = true;
                else flag_ide = false;                

                // The index into clsSettings.Cut is bits 16 to 17 of the first word (0 to 3), plus
                // 4 when flag_ide is set and bit 15 of the first word is 1, giving 0 to 7. For
                // example, bits 16 to 17 equal to 2 with both flags set select Cut[6]; a false
                // entry drops the record.
                if (!clsSettings.Cut[((int)((BitConverter.ToUInt32(arr, I1) >> 16) & 3)) + (((flag_ide) && ((BitConverter.ToUInt32(arr, I1) >> 15) & 1) == 1) ? 4 : 0)]) {
                    System.Array.Resize(ref arr_buff, arr_buff.Length - MIN_SOCK_CAN_PACKET);
                    I1 += MIN_SOCK_CAN_PACKET;
                }
                else {
                    for (int i = 0; i < MIN_SOCK_CAN_PACKET; i++)
                        arr_buff[j + i] = arr[I1 + i];
                    j += MIN_SOCK_CAN_PACKET;
                    I1 += MIN_SOCK_CAN_PACKET;
                }
            }
            return arr_buff;
        }
    }  
}
