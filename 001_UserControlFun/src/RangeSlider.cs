// The two-thumb slider of CANCutter's window: one slider for LowerValue above one for UpperValue,
// both over Minimum..Maximum; the lower value never passes the upper one.
namespace UserControlFun {
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;

    public class RangeSlider : UserControl {
        public static readonly DependencyProperty MinimumProperty =
            DependencyProperty.Register("Minimum", typeof(double), typeof(RangeSlider), new PropertyMetadata(0.0));
        public static readonly DependencyProperty MaximumProperty =
            DependencyProperty.Register("Maximum", typeof(double), typeof(RangeSlider), new PropertyMetadata(1.0));
        public static readonly DependencyProperty LowerValueProperty =
            DependencyProperty.Register("LowerValue", typeof(double), typeof(RangeSlider),
                new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty UpperValueProperty =
            DependencyProperty.Register("UpperValue", typeof(double), typeof(RangeSlider),
                new FrameworkPropertyMetadata(1.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public double Minimum {
            get { return (double)GetValue(MinimumProperty); }
            set { SetValue(MinimumProperty, value); }
        }
        public double Maximum {
            get { return (double)GetValue(MaximumProperty); }
            set { SetValue(MaximumProperty, value); }
        }
        public double LowerValue {
            get { return (double)GetValue(LowerValueProperty); }
            set { SetValue(LowerValueProperty, value); }
        }
        public double UpperValue {
            get { return (double)GetValue(UpperValueProperty); }
            set { SetValue(UpperValueProperty, value); }
        }

        public RangeSlider() {
            Slider lower = NewSlider("LowerValue");
            Slider upper = NewSlider("UpperValue");
            lower.ValueChanged += (s, e) => { if (upper.Value < lower.Value) upper.Value = lower.Value; };
            upper.ValueChanged += (s, e) => { if (lower.Value > upper.Value) lower.Value = upper.Value; };
            StackPanel panel = new StackPanel();
            panel.Children.Add(lower);
            panel.Children.Add(upper);
            Content = panel;
        }

        private Slider NewSlider(string valuePath) {
            Slider slider = new Slider();
            slider.SetBinding(Slider.MinimumProperty, new Binding("Minimum") { Source = this });
            slider.SetBinding(Slider.MaximumProperty, new Binding("Maximum") { Source = this });
            slider.SetBinding(Slider.ValueProperty, new Binding(valuePath) { Source = this, Mode = BindingMode.TwoWay });
            return slider;
        }
    }
}
