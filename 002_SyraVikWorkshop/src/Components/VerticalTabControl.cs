/*
 * Draws a TabControl whose fixed-size tabs run down the left edge, painting its own headers,
 * border, separator and images in configurable colours. InitializeComponent sets left alignment,
 * OwnerDrawFixed mode and ItemSize 24 by 120. The drawing treats ItemSize.Height (120) as the
 * width of the header strip, placing the strip edge at ItemSize.Height + 3 or + 4. Each OnDrawItem
 * call clears the whole surface and repaints every header, not only the item in the event
 * arguments.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SyraVik.Workshop.Components
{
    public class VerticalTabControl : TabControl
    {
        //public variables
        [System.ComponentModel.Category("Внешний вид")]
        [System.ComponentModel.DefaultValue(typeof(Color), "255, 255, 255")]
        [System.ComponentModel.Description("Цвет рамки")]
        [System.ComponentModel.DisplayName("BorderColor")]
        [System.ComponentModel.TypeConverter(typeof(Color))]
        public Color BorderColor { get; set; }

        /// <summary>
        /// Fills headers that are not selected.
        /// </summary>
        [System.ComponentModel.Category("Внешний вид")]
        [System.ComponentModel.DefaultValue(typeof(Color), "255, 255, 255")]
        [System.ComponentModel.Description("Цвет задненого фона заголовка вкладки")]
        [System.ComponentModel.DisplayName("HeaderBackgroundColor")]
        [System.ComponentModel.TypeConverter(typeof(Color))]
        public Color HeaderBackgroundColor { get; set; }

        /// <summary>
        /// Colours the text of every header, the selected one included.
        /// </summary>
        [System.ComponentModel.Category("Внешний вид")]
        [System.ComponentModel.DefaultValue(typeof(Color), "255, 255, 255")]
        [System.ComponentModel.Description("Цвет шрифта")]
        [System.ComponentModel.DisplayName("HeaderForegroundColor")]
        [System.ComponentModel.TypeConverter(typeof(Color))]
        public Color HeaderForegroundColor { get; set; }

        /// <summary>
        /// Fills and outlines the selected header.
        /// </summary>
        public Color HeaderSelectedBackgroundColor { get; set; }

        public Color HeaderSelectedForegroundColor { get; set; }

        /// <summary>
        /// When true, top, right and bottom lines are drawn in BorderColor, starting at the header
        /// strip's edge.
        /// </summary>
        [System.ComponentModel.Category("Внешний вид")]
        [System.ComponentModel.DefaultValue(false)]
        [System.ComponentModel.Description("Индикатор видимости границ")]
        [System.ComponentModel.DisplayName("IsVisibleBorder")]
        public bool IsVisibleBorder { get; set; }

        /// <summary>
        /// When true, a full-height line is drawn at the header strip's edge in SeparatorColor.
        /// </summary>
        [System.ComponentModel.Category("Внешний вид")]
        [System.ComponentModel.DefaultValue(false)]
        [System.ComponentModel.Description("Индикатор видимости разделителя")]
        [System.ComponentModel.DisplayName("IsVisibleSeparator")]
        public bool IsVisibleSeparator { get; set; }

        [System.ComponentModel.Category("Внешний вид")]
        [System.ComponentModel.DefaultValue(typeof(Color), "255, 255, 255")]
        [System.ComponentModel.Description("Цвет разделителя")]
        [System.ComponentModel.DisplayName("SeparatorColor")]
        [System.ComponentModel.TypeConverter(typeof(Color))]
        public Color SeparatorColor { get; set; }

        //private unmovable variables
        private System.ComponentModel.IContainer components = null;

        //Constructor
        public VerticalTabControl()
        {
            InitializeComponent();
        }

        //overriden methods
        protected override void Dispose(bool disposing)
        {
            // The container is released only when disposing is true.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            var graphic = e.Graphics;
            var border = new SolidBrush(BackColor);
            // Clearing first wipes the previous selection marker, because every header is
            // repainted on each call.
            graphic.Clear(BackColor);
            // Fills the header strip, ItemSize.Height + 4 wide (124 px by default), in BackColor.
            graphic.FillRectangle(border, new Rectangle(0, 0, ItemSize.Height + 4, Height));
            if (IsVisibleBorder)
            {
                var borderPen = new Pen(BorderColor);
                // Only three sides are drawn; the left edge of the page area is the separator line
                // at the same x.
                graphic.DrawLine(borderPen, new Point(ItemSize.Height + 3, 0), new Point(Width - 1, 0));
                graphic.DrawLine(borderPen, new Point(Width - 1, 0), new Point(Width - 1, Height - 1));
                graphic.DrawLine(borderPen, new Point(ItemSize.Height + 3, Height - 1), new Point(Width - 1, Height - 1));
            }
            if (IsVisibleSeparator)
            {
                var separatorPen = new Pen(SeparatorColor);
                graphic.DrawLine(separatorPen, new Point(ItemSize.Height + 3, 0), new Point(ItemSize.Height + 3, Height));
            }
            for (var i = 0; i < TabCount; i++)
            {
                // Widening the tab rectangle by 3 px makes the header reach the separator at the
                // strip's edge.
                var headerRect = new Rectangle(new Point(GetTabRect(i).Location.X, GetTabRect(i).Location.Y), new Size(GetTabRect(i).Width + 3, GetTabRect(i).Height));
                if (i == SelectedIndex)
                {
                    graphic.FillRectangle(new SolidBrush(HeaderSelectedBackgroundColor), headerRect);
                    graphic.DrawRectangle(new Pen(HeaderSelectedBackgroundColor), headerRect);
                    graphic.SmoothingMode = SmoothingMode.HighQuality;
                    // The marker triangle straddles the strip edge from x ItemSize.Height - 3 to +
                    // 4, with y values taken from the tab's Y by integer division. For a tab at Y
                    // 48 with the default ItemSize, the points are (124, 9), (117, 18) and (124,
                    // 27).
                    var points = new[]
                    {
                        new Point(ItemSize.Height + 4, GetTabRect(i).Location.Y / 5),
                        new Point(ItemSize.Height - 3, (GetTabRect(i).Location.Y / 5) * 2),
                        new Point(ItemSize.Height + 4, (GetTabRect(i).Location.Y / 5) * 3)
                    };
                    // Filling with the page's BackColor makes the triangle look like part of the
                    // page.
                    graphic.FillPolygon(new SolidBrush(TabPages[i].BackColor), points);
                    graphic.DrawPolygon(new Pen(SeparatorColor), points);
                    graphic.DrawLine(new Pen(SeparatorColor), new Point(headerRect.Location.X, headerRect.Location.Y - 1), new Point(headerRect.Location.X, headerRect.Location.Y));
                }
                else
                {
                    // An unselected header gets its fill plus a right-edge line in SeparatorColor.
                    graphic.FillRectangle(new SolidBrush(HeaderBackgroundColor), headerRect);
                    graphic.DrawLine(new Pen(SeparatorColor), new Point(headerRect.Right, headerRect.Top), new Point(headerRect.Right, headerRect.Bottom));
                }
                // The text is centred both ways in the widened header rectangle.
                graphic.DrawString(TabPages[i].Text, Font, new SolidBrush(HeaderForegroundColor), headerRect, new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center });
                // Images are matched to tabs by position in ImageList, not by TabPage.ImageIndex.
                // A tab without an image at its index gets none. An image is drawn 3 px from the
                // left and centred vertically; a 16 px image in a 24 px header sits 4 px down.
                if (ImageList != null && ImageList.Images.Count > i)
                {
                    var image = ImageList.Images[i];
                    graphic.DrawImage(image, new Point(headerRect.Location.X + 3, headerRect.Location.Y + (headerRect.Height - image.Height) / 2));
                }
            }
        }

        //private and protected methods
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Alignment = TabAlignment.Left;
            ClientSize = new Size(200, 100);
            DrawMode = TabDrawMode.OwnerDrawFixed;
            ItemSize = new Size(24, 120);
            SizeMode = TabSizeMode.Fixed;
            Text = "VerticalTabControl";
        }
    }
}
