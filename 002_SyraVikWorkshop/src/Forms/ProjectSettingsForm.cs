/*
 * Dialog that edits a ProjectSettings object in place: Port, TimeInterface and TimeController
 * forward to it, and the bindings update it on each text change, so edits reach the settings as
 * they are typed. The CAN interface list is edited in a separate dialog, after which the
 * time-interface choices are rebuilt from it. InitializeComponent has to run before InitUI and
 * InitEvents, which use the controls.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Bindings;
using SyraVik.Workshop.Projects;

namespace SyraVik.Workshop.Forms
{
    public partial class ProjectSettingsForm : Form
    {
        private CANInterfaceCollectionSettingsForm _canInterfaceCollectionSettingsForm;

        public ProjectSettings ProjectSettings { get; }

        private bool _enableTime;

        public ushort Port
        {
            get => ProjectSettings.Port;
            set => ProjectSettings.Port = value;
        }

        public byte TimeInterface
        {
            get => ProjectSettings.TimeInterface;
            set => ProjectSettings.TimeInterface = value;
        }

        public byte TimeController 
        {
            get => ProjectSettings.TimeController;
            set => ProjectSettings.TimeController = value;
        }

        /// <summary>
        /// Only this setter changes the two time controls; the field's initial false leaves them as
        /// the designer created them, enabled.
        /// </summary>
        public bool EnableTime
        {
            get => _enableTime;
            set
            {
                _enableTime = value;
                TimeInterfaceComboBox.Enabled = _enableTime;
                TimeControllerMaskedTextBox.Enabled = _enableTime;
            }
        }

        public ProjectSettingsForm(ProjectSettings projectSettings)
        {
            ProjectSettings = projectSettings;
            InitializeComponent();
            InitUI();
            InitEvents();
        }

        private void InitUI()
        {
            SuspendLayout();

            // With formatting off and OnPropertyChanged, Port is written on every text change.
            PortTextBox.DataBindings.Add("Text", this, nameof(Port), false, DataSourceUpdateMode.OnPropertyChanged);

            // Entry i reads "CAN i+1" and its index i is what gets stored as TimeInterface.
            for (var i = 0; i < ProjectSettings.CANInterfaces.Length; i++)
                TimeInterfaceComboBox.Items.Add(@"CAN " + (i+1));

            TimeControllerMaskedTextBox.DataBindings.Add(new ByteHexBinding("Text", this, "TimeController", false,
                           DataSourceUpdateMode.OnPropertyChanged));
            ResumeLayout();
        }
        private void InitEvents()
        {
            PortTextBox.KeyPress += (sender, args) =>
            {
                // Only digits and backspace (char 8) are accepted.
                if (!char.IsDigit(args.KeyChar) && !(args.KeyChar == Convert.ToChar(8))) //Backspace character
                    args.Handled = true;
            };
            TimeInterfaceComboBox.SelectedIndexChanged += (sender, args) =>
            {
                // SelectedIndex is -1 when nothing is selected, including after Items.Clear; cast
                // to byte it would become 255.
                if (TimeInterfaceComboBox.SelectedIndex >= 0)
                    TimeInterface = (byte)TimeInterfaceComboBox.SelectedIndex;
            };

            OpenCANInterfaceCollectionSettingsButton.Click += (sender, args) =>
            {
                _canInterfaceCollectionSettingsForm = new CANInterfaceCollectionSettingsForm(ProjectSettings.CANInterfaces);
                if (_canInterfaceCollectionSettingsForm.ShowDialog() == DialogResult.OK)
                {
                    // On OK the interface array is replaced, the choices rebuilt, and the time
                    // controls enabled only if at least one interface remains.
                    ProjectSettings.CANInterfaces = _canInterfaceCollectionSettingsForm.Interfaces.ToArray();
                    TimeInterfaceComboBox.Items.Clear();
                    for (var i = 0; i < ProjectSettings.CANInterfaces.Length; i++)
                        TimeInterfaceComboBox.Items.Add(@"CAN " + (i + 1));
                    if (ProjectSettings.CANInterfaces == null || ProjectSettings.CANInterfaces.Length == 0)
                        EnableTime = false;
                    else
                        EnableTime = true;
                }
            };
        }
    }
}
