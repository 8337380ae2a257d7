/*
 * Serves as a Component base class. It gives subclasses a MenuStrip field and two empty virtual
 * hooks, Init and InitUI, to override. The constructor creates a component container, and Dispose
 * releases that container before the base class disposes.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class BaseControlTab : System.ComponentModel.Component
    {
        //protected variables
        protected MenuStrip menuStrip;

        private IContainer components = null;

        //Constructor
        public BaseControlTab()
        {
            InitializeComponent();
        }

        //protected methods
        protected virtual void Init()
        {

        }

        protected virtual void InitUI()
        {

        }

        //overriden methods
        protected override void Dispose(bool disposing)
        {
            // The container is released only when disposing is true; a call with false goes
            // straight to the base.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //private and protected methods
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }
    }
}
