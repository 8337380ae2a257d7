/*
 * A tab page that holds an entity of type T, fixed when the page is constructed.
 */
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class TabPage<T> : TabPage
    {
        public T Entity { get; }

        public TabPage(T entity) => Entity = entity;
    }
}
