// Stand-in for LiveCharts.Wpf: the chart and its axes as 033's weather page binds them (compile-only; WPF does not run here).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace LiveCharts.Wpf
{
    /// <summary>
    /// Plain Control with no template or drawing: Series and DataClickCommand are only stored, and
    /// AxisX and AxisY are get-only here, whereas LiveCharts declares them as settable dependency
    /// properties.
    /// </summary>
    public class CartesianChart : Control
    {
        public static readonly DependencyProperty SeriesProperty = DependencyProperty.Register("Series", typeof(SeriesCollection), typeof(CartesianChart));
        public static readonly DependencyProperty DataClickCommandProperty = DependencyProperty.Register("DataClickCommand", typeof(ICommand), typeof(CartesianChart));

        public SeriesCollection Series { get { return (SeriesCollection)GetValue(SeriesProperty); } set { SetValue(SeriesProperty, value); } }
        public ICommand DataClickCommand { get { return (ICommand)GetValue(DataClickCommandProperty); } set { SetValue(DataClickCommandProperty, value); } }
        public AxesCollection AxisX { get; } = new AxesCollection();
        public AxesCollection AxisY { get; } = new AxesCollection();
    }

    public class AxesCollection : ObservableCollection<Axis>
    {
    }

    public class Axis : FrameworkElement
    {
        public static readonly DependencyProperty LabelsProperty = DependencyProperty.Register("Labels", typeof(IList<string>), typeof(Axis));
        public static readonly DependencyProperty LabelFormatterProperty = DependencyProperty.Register("LabelFormatter", typeof(Func<double, string>), typeof(Axis));

        public IList<string> Labels { get { return (IList<string>)GetValue(LabelsProperty); } set { SetValue(LabelsProperty, value); } }
        public Func<double, string> LabelFormatter { get { return (Func<double, string>)GetValue(LabelFormatterProperty); } set { SetValue(LabelFormatterProperty, value); } }
    }
}
