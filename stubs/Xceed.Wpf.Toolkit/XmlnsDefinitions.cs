// Stand-in for the Xceed WPF toolkit: the XAML namespace 035's simulate view uses (xmlns:xctk).
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/toolkit", "Xceed.Wpf.Toolkit")]
