using System;
using System.Windows;
using System.Windows.Controls;

namespace CutSteelResultReporter
{
    /// <summary>Data templates built in code: each item shows what the factory makes for it.</summary>
    public static class TemplateGenerator
    {
        private sealed class Host : ContentControl
        {
            public static readonly DependencyProperty FactoryProperty = DependencyProperty.Register("Factory", typeof(Func<object>), typeof(Host),
                new PropertyMetadata(null, (d, e) => ((Host)d).Content = ((Func<object>)e.NewValue)?.Invoke()));
        }

        public static DataTemplate CreateDataTemplate(Func<object> factory)
        {
            var host = new FrameworkElementFactory(typeof(Host));
            host.SetValue(Host.FactoryProperty, factory);
            return new DataTemplate(typeof(DependencyObject)) { VisualTree = host };
        }
    }
}
