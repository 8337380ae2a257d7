/*
 * Concrete grid with the shared selection behaviour, whose two fill hooks do nothing.
 */
namespace SyraVik.Workshop.Components
{
    public class SendingDataGridViewComponent : DataGridView
    {
        protected override void Fill(bool clear = false)
        {
        }

        protected override void FillRow(int index)
        {
        }
    }
}
