/*
 * Base form exposing a typed Result that derived dialogs set.
 */
namespace SyraVik.Workshop.Windows
{ 
    public class DialogWindow<T> : System.Windows.Forms.Form
    {
        public T Result { get; protected set;  }
    }
}
