/*
 * Dialog for editing the CAN interfaces held in a repository, returning the repository's contents
 * as its result on OK. The grid and the settings component share one repository: selecting a grid
 * row loads that interface into the settings component, and clearing the selection resets it. Add
 * and Remove change the repository directly, and Cancel closes without setting Result.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Repositories;

namespace SyraVik.Workshop.Windows
{
    public partial class InterfacesSettingsWindow : DialogWindow<IEnumerable<CanInterface>>
    {
        private CanInterfaceRepository _repository;
        private bool _isInitialized;

        /// <summary>
        /// With this constructor, Initialize must be called before any button is used, since the
        /// handlers dereference _repository.
        /// </summary>
        public InterfacesSettingsWindow()
        {
            InitializeComponent();
        }

        public InterfacesSettingsWindow(CanInterfaceRepository repository) : this()
        {
            Initialize(repository);
        }

        public void Initialize(CanInterfaceRepository repository)
        {
            // Repeated calls do nothing, so the selection events are subscribed only once.
            if (_isInitialized) return;

            _repository = repository;

            _interfaceDataGridViewComponent.Initialize(_repository);
            _canInterfaceComponent.Initialize(_repository);
            
            InitializeEvents();
            _isInitialized = true;
        }

        private void InitializeEvents()
        {
            _interfaceDataGridViewComponent.SelectionReset += InterfaceDataGridViewComponentOnSelectionReset;
            _interfaceDataGridViewComponent.SelectionSet += InterfaceDataGridViewComponentOnSelectionSet;
        }

        private void InterfaceDataGridViewComponentOnSelectionReset()
        {
            _canInterfaceComponent.Reset();
        }

        private void InterfaceDataGridViewComponentOnSelectionSet()
        {
            _canInterfaceComponent.Set(_interfaceDataGridViewComponent.SelectedInterface);
        }

        private void AddButtonOnClick(object sender, EventArgs e)
        {
            // The new interface gets the number the repository reports as free; its other
            // properties keep their defaults.
            _repository.Add(new CanInterface
            {
                Number = _repository.GetAvailableNumber(),
            });
        }

        private void RemoveButtonOnClick(object sender, EventArgs e)
        {
            _repository.Remove(_interfaceDataGridViewComponent.SelectedInterface);
        }

        private void ApplyButtonOnClick(object sender, EventArgs e)
        {
            // Result is read before Close, so the caller gets the list after every add and remove.
            Result = _repository.Get();
            Close();
        }

        private void CancelButtonOnClick(object sender, EventArgs e)
        {
            Close();
        }
    }
}
