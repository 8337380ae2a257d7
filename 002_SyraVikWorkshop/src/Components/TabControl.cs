/*
 * Owner-draws a tab strip in which every header is repainted with a fill colour, a 12x12 close
 * icon near its right edge and its text. The selected header has its own size and colour settings.
 * A click on the selected tab's close icon raises TabPageClosing with that page. OnDrawItem and
 * OnMouseClick compute the icon rectangle with the same formula, so the drawn icon and its hit
 * area stay aligned only while both agree.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.Components
{
    public class TabControl : System.Windows.Forms.TabControl
    {
        [TypeConverter(typeof(Boolean))]
        [DisplayName("AutoTabPageHeaderWidth")]
        [Description("Автоматическая ширина заголовка вкладки")]
        public bool AutoTabPageHeaderWidth { get; set; }
        
        [TypeConverter(typeof(Color))]
        [DisplayName("ActiveTabPageHeaderColor")]
        [Description("Цвет заголовка активной вкладки")]
        [Category("Внешний вид")]
        public Color ActiveTabPageHeaderColor { get; set; }
        
        /// <summary>
        /// When left empty, the selected header falls back to TabPageHeaderSize.
        /// </summary>
        [TypeConverter(typeof(Size))]
        [DisplayName("ActiveTabPageHeaderSize")]
        [Description("Размер заголовка активной вкладки")]
        [Category("Внешний вид")]
        public Size ActiveTabPageHeaderSize { get; set; }
        
        [TypeConverter(typeof(Button[]))]
        [DisplayName("Buttons")]
        [Description("Кнопки")]
        [Category("Поведение")]
        public Button[] Buttons { get; set; }

        [TypeConverter(typeof(Size))]
        [DisplayName("TabPageHeaderSize")]
        [Description("Размер заголовка вкладки")]
        [Category("Внешний вид")]
        public Size TabPageHeaderSize { get; set; }
        
        [TypeConverter(typeof(Color))]
        [DisplayName("TabPageHeaderColor")]
        [Description("Цвет заголовка вкладки")]
        [Category("Внешний вид")]
        public Color TabPageHeaderColor { get; set; }

        /// <summary>
        /// Raised with the page whose close icon was clicked; the control does not remove the page
        /// itself.
        /// </summary>
        public event Action<TabPage> TabPageClosing; 
        
        public TabControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Repaints every header on each call, whichever item e refers to, and does not use
        /// e.Bounds.
        /// </summary>
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            for (var i = 0; i < TabCount; i++)
            {
                var rectangle = GetTabRect(i);
                
                #region Сохранение размеров изначального прямоугольника

                // Kept so inactive headers can be shifted by how much their height changed.
                var defaultRectangleSize = rectangle.Size;

                #endregion
                
                var tabTextSize = e.Graphics.MeasureString(TabPages[i].Text, Font);

                // The selected tab uses ActiveTabPageHeaderSize when it is set and the others use
                // TabPageHeaderSize.
                if (i == SelectedIndex)
                {
                    #region Увеличение размеров прямоугольника под текст
                    
                    rectangle.Size = ActiveTabPageHeaderSize.IsEmpty ? TabPageHeaderSize : ActiveTabPageHeaderSize;
                    
                    #endregion

                    e.Graphics.FillRectangle(new SolidBrush(ActiveTabPageHeaderColor), rectangle);
                    // The icon sits 16 pixels left of the header's right edge and is centred in
                    // the header height measured from the control's top, not from rectangle.Y. For
                    // example, X 100, width 120 and height 24 give a 12x12 icon at (204, 6).
                    e.Graphics.DrawImage(Resources.Close16x16, rectangle.X + rectangle.Width - 16, (rectangle.Height-12)/2, 12, 12);
                    // Text is laid out inside the resized header rectangle.
                    e.Graphics.DrawString(TabPages[i].Text, Font, new SolidBrush(Color.Black), rectangle);
                }
                else
                {
                    #region Увеличение размеров прямоугольника под текст

                    rectangle.Size = TabPageHeaderSize;

                    
                    #endregion
                    
                    // Inactive headers are shifted up by the difference between the height just
                    // chosen and the default height so they line up.
                    rectangle.Y -= rectangle.Height - defaultRectangleSize.Height;

                    e.Graphics.FillRectangle(new SolidBrush(TabPageHeaderColor), rectangle);
                    e.Graphics.DrawImage(Resources.Close16x16, rectangle.X + rectangle.Width - 16, (rectangle.Height-12)/2, 12, 12);
                    e.Graphics.DrawString(TabPages[i].Text, Font, new SolidBrush(Color.Black), rectangle);
                }
            }
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            // There is nothing to close when no tab is selected.
            if (SelectedIndex < 0) return;

            // Only the selected tab's close icon is hit-tested, where OnDrawItem draws it in the
            // selected header's size.
            var rectangle = GetTabRect(SelectedIndex);
            rectangle.Size = ActiveTabPageHeaderSize.IsEmpty ? TabPageHeaderSize : ActiveTabPageHeaderSize;
            // Same formula as the icon in OnDrawItem, so changing one means changing the other.
            rectangle = new Rectangle(rectangle.X + rectangle.Width - 16, (rectangle.Height-12)/2, 12, 12);
            if (!rectangle.Contains(e.X, e.Y)) return;
            
            TabPageClosing?.Invoke(TabPages[SelectedIndex]);
        }

        /// <summary>
        /// Owner drawing is what makes the control call OnDrawItem.
        /// </summary>
        private void InitializeComponent()
        {
            DrawMode = TabDrawMode.OwnerDrawFixed;
        }
    }
}
