/*
 * Shows and edits one CanInterface in a four-row table: a read-only caption, a 1-based number
 * spinner, a protocol checkbox and a read-only decoder path with two buttons. Initialize stores
 * the repository and wires the spinner and checkbox once. Set binds an interface, fills the
 * controls and subscribes to its PropertyChanged; Reset unsubscribes, blanks the controls and
 * disables the panel. Control edits are written to the bound interface, and its PropertyChanged
 * handler passes the interface to the repository's Edit. Initialize must therefore come before the
 * first Set.
 */
using System.ComponentModel;
using System.Windows.Forms;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Repositories;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Components.CanInterfaces
{
    public class CanInterfaceComponent : TableLayoutPanel
    {
        //private unmovable variables
        private CanInterface _interface;
        private bool _isInitialized;
        private CanInterfaceRepository _repository;
        private TextBox _nameCanInterfaceTextBox;
        private TextBox _labelNumberCanInterfaceTextBox;
        private NumericUpDown _numberCanInterfaceNumericUpDown;
        private TextBox _labelProtocolSyravikCanInterfaceTextBox;
        private CheckBox _protocolSyravikCanInterfaceCheckBox;
        private TextBox _labelDecoderCanInterfaceTextBox;
        private TextBox _decoderCanInterfaceTextBox;
        private Button _importDecoderCanInterfaceButton;
        private Button _resetDecoderCanInterfaceButton;

        //Constructor
        public CanInterfaceComponent()
        {
            InitializeComponent();
        }

        public CanInterfaceComponent(CanInterfaceRepository repository) : this()
        {
            Initialize(repository);
        }

        //public methods
        public void Initialize(CanInterfaceRepository repository)
        {
            // A second call is ignored, so the first repository stays and the events are not wired
            // twice.
            if (_isInitialized) return;
            _repository = repository;
            _isInitialized = true;
            InitializeEvents();
        }

        public void Reset()
        {
            // Unsubscribing before the reference is dropped stops the old interface from pushing
            // edits to the repository.
            if (_interface != null) _interface.PropertyChanged -= InterfaceOnPropertyChanged;
            _interface = null;
            ResetUI();
        }

        public void Set(CanInterface @interface)
        {
            // A null argument throws before any field or control changes.
            _interface = @interface ?? throw new System.ArgumentNullException(nameof(@interface), "Нельзя передавать пустую ссылку");
            SetUI();
            // Subscribing only after SetUI keeps the write-backs caused by filling the controls
            // from reaching the repository's Edit through this handler.
            _interface.PropertyChanged += InterfaceOnPropertyChanged;
        }

        //private and protected methods
        private void InitializeEvents()
        {
            _numberCanInterfaceNumericUpDown.ValueChanged += NumberCanNumericUpDownOnValueChanged;
            _protocolSyravikCanInterfaceCheckBox.CheckedChanged += ProtocolSyravikCheckBoxOnCheckedChanged;
        }

        private void ResetUI()
        {
            SuspendLayout();
            Enabled = false;
            _protocolSyravikCanInterfaceCheckBox.Checked = false;
            _decoderCanInterfaceTextBox.Text = "Не определен";
            _nameCanInterfaceTextBox.Text = "Не определен";
            ResumeLayout(false);
            PerformLayout();
        }

        private void SetUI()
        {
            SuspendLayout();
            Enabled = true;
            // Number is stored 0-based and shown 1-based, so Number 0 shows as 1 and as "CAN 1";
            // the spinner's 1 to 256 range matches byte values 0 to 255.
            _numberCanInterfaceNumericUpDown.Value = _interface.Number + 1;
            _protocolSyravikCanInterfaceCheckBox.Checked = _interface.EnabledProtocolSyravik;
            _decoderCanInterfaceTextBox.Text = _interface.DecoderPath;
            _nameCanInterfaceTextBox.Text = $"CAN {_interface.Number + 1}";
            ResumeLayout(false);
            PerformLayout();
        }

        private void InterfaceOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only the protocol flag is echoed back to the checkbox, but every property change is
            // saved through the repository.
            if(e.PropertyName == "EnabledProtocolSyravik") _protocolSyravikCanInterfaceCheckBox.Checked = ((CanInterface)sender).EnabledProtocolSyravik;
            _repository.Edit((CanInterface)sender);
        }

        private void NumberCanNumericUpDownOnValueChanged(object sender, System.EventArgs e)
        {
            if (_interface == null) return;
            // Another interface already uses the chosen number. Moving up searches forward for a
            // free number, and moving down searches backward. For example, if this interface has
            // Number 2 and the user picks 4 (Number 3), which is taken, GetNextAvailableNumber(3)
            // is used. Setting Value on the next lines re-enters this handler with the free
            // number, which passes the check and assigns it.
            if (_repository.ContainsByKey((byte) (_numberCanInterfaceNumericUpDown.Value - 1)) &&
                _numberCanInterfaceNumericUpDown.Value - 1 != _interface.Number)
            {
                var number = _numberCanInterfaceNumericUpDown.Value - 1;
                number = number > _interface.Number ? _repository.GetNextAvailableNumber((byte) number) : _repository.GetPreviousAvailableNumber((byte) number);
                _numberCanInterfaceNumericUpDown.Value = number + 1;
                MessageBox.Show($"Текущий номер интерфейса занят. Интерфейсу будет дан другой номер: {number+1}", @"Внимание", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            // Subtracting 1 maps the spinner's 1 to 256 to byte 0 to 255.
            _interface.Number = (byte) (_numberCanInterfaceNumericUpDown.Value - 1);
        }

        private void ProtocolSyravikCheckBoxOnCheckedChanged(object sender, System.EventArgs e)
        {
            if (_interface == null) return;
            // The change reaches the repository only through the interface's PropertyChanged
            // handler subscribed in Set.
            _interface.EnabledProtocolSyravik = _protocolSyravikCanInterfaceCheckBox.Checked;
        }

        /// <summary>
        /// The four columns are two 50% columns for label and value plus two fixed 21 px columns
        /// for the decoder buttons. The caption spans all four columns, and the spinner and
        /// checkbox span three.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            _nameCanInterfaceTextBox = new TextBox();
            _labelNumberCanInterfaceTextBox = new TextBox();
            _numberCanInterfaceNumericUpDown = new NumericUpDown();
            _labelProtocolSyravikCanInterfaceTextBox = new TextBox();
            _protocolSyravikCanInterfaceCheckBox = new CheckBox();
            _labelDecoderCanInterfaceTextBox = new TextBox();
            _decoderCanInterfaceTextBox = new TextBox();
            _importDecoderCanInterfaceButton = new Button();
            _resetDecoderCanInterfaceButton = new Button();
            _nameCanInterfaceTextBox.BorderStyle = BorderStyle.FixedSingle;
            _nameCanInterfaceTextBox.Dock = DockStyle.Fill;
            _nameCanInterfaceTextBox.Margin = new Padding(0);
            _nameCanInterfaceTextBox.Name = "NameCanInterfaceTextBox";
            _nameCanInterfaceTextBox.ReadOnly = true;
            _nameCanInterfaceTextBox.Text = "";
            _labelNumberCanInterfaceTextBox.BorderStyle = BorderStyle.FixedSingle;
            _labelNumberCanInterfaceTextBox.Dock = DockStyle.Fill;
            _labelNumberCanInterfaceTextBox.Margin = new Padding(0);
            _labelNumberCanInterfaceTextBox.Name = "LabelNumberCanInterfaceTextBox";
            _labelNumberCanInterfaceTextBox.ReadOnly = true;
            _labelNumberCanInterfaceTextBox.Text = "Номер интерфейса";
            _numberCanInterfaceNumericUpDown.BorderStyle = BorderStyle.FixedSingle;
            _numberCanInterfaceNumericUpDown.Dock = DockStyle.Fill;
            _numberCanInterfaceNumericUpDown.Margin = new Padding(0);
            _numberCanInterfaceNumericUpDown.Maximum = new decimal(new int[] {
            256,
            0,
            0,
            0});
            _numberCanInterfaceNumericUpDown.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            _labelProtocolSyravikCanInterfaceTextBox.BorderStyle = BorderStyle.FixedSingle;
            _labelProtocolSyravikCanInterfaceTextBox.Dock = DockStyle.Fill;
            _labelProtocolSyravikCanInterfaceTextBox.Margin = new Padding(0);
            _labelProtocolSyravikCanInterfaceTextBox.Name = "LabelProtocolSyravikCanInterfaceTextBox";
            _labelProtocolSyravikCanInterfaceTextBox.ReadOnly = true;
            _labelProtocolSyravikCanInterfaceTextBox.Text = "SyraVik";
            _protocolSyravikCanInterfaceCheckBox.Dock = DockStyle.Fill;
            _protocolSyravikCanInterfaceCheckBox.Margin = new Padding(0);
            _protocolSyravikCanInterfaceCheckBox.Name = "ProtocolSyravikCanInterfaceCheckBox";
            _labelDecoderCanInterfaceTextBox.BorderStyle = BorderStyle.FixedSingle;
            _labelDecoderCanInterfaceTextBox.Dock = DockStyle.Fill;
            _labelDecoderCanInterfaceTextBox.Margin = new Padding(0);
            _labelDecoderCanInterfaceTextBox.Name = "LabelDecoderCanInterfaceTextBox";
            _labelDecoderCanInterfaceTextBox.ReadOnly = true;
            _labelDecoderCanInterfaceTextBox.Text = "Декодер";
            _decoderCanInterfaceTextBox.BorderStyle = BorderStyle.FixedSingle;
            _decoderCanInterfaceTextBox.Dock = DockStyle.Fill;
            _decoderCanInterfaceTextBox.Margin = new Padding(0);
            _decoderCanInterfaceTextBox.Name = "LabelDecoderCanInterfaceTextBox";
            _decoderCanInterfaceTextBox.ReadOnly = true;
            _decoderCanInterfaceTextBox.Text = "";
            _importDecoderCanInterfaceButton.FlatStyle = FlatStyle.Flat;
            _importDecoderCanInterfaceButton.Image = Resources.Import16x16;
            _importDecoderCanInterfaceButton.Margin = new Padding(0);
            _importDecoderCanInterfaceButton.Name = "ImportDecoderCanInterfaceButton";
            _importDecoderCanInterfaceButton.Padding = new Padding(0);
            _importDecoderCanInterfaceButton.Size = new System.Drawing.Size(20, 20);
            _resetDecoderCanInterfaceButton.FlatStyle = FlatStyle.Flat;
            _resetDecoderCanInterfaceButton.Image = Resources.CrossWithPadding16x16;
            _resetDecoderCanInterfaceButton.Margin = new Padding(0);
            _resetDecoderCanInterfaceButton.Name = "ResetDecoderCanInterfaceButton";
            _resetDecoderCanInterfaceButton.Padding = new Padding(0);
            _resetDecoderCanInterfaceButton.Size = new System.Drawing.Size(20, 20);
            Dock = DockStyle.Fill;
            ColumnCount = 4;
            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21F));
            ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 21F));
            Margin = new Padding(0);
            MinimumSize = new System.Drawing.Size(50, 25);
            RowCount = 4;
            RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            RowStyles.Add(new RowStyle(SizeType.Absolute, 21F));
            Controls.Add(_nameCanInterfaceTextBox, 0, 0);
            Controls.Add(_labelNumberCanInterfaceTextBox, 0, 1);
            Controls.Add(_numberCanInterfaceNumericUpDown, 1, 1);
            Controls.Add(_labelProtocolSyravikCanInterfaceTextBox, 0, 2);
            Controls.Add(_protocolSyravikCanInterfaceCheckBox, 1, 2);
            Controls.Add(_labelDecoderCanInterfaceTextBox, 0, 3);
            Controls.Add(_decoderCanInterfaceTextBox, 1, 3);
            Controls.Add(_importDecoderCanInterfaceButton, 2, 3);
            Controls.Add(_resetDecoderCanInterfaceButton, 3, 3);
            SetColumnSpan(_nameCanInterfaceTextBox, 4);
            SetColumnSpan(_numberCanInterfaceNumericUpDown, 3);
            SetColumnSpan(_protocolSyravikCanInterfaceCheckBox, 3);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
