using System.Linq;
using System.Windows.Controls;
using lorlaVik.Controls;

namespace PrireTia
{
    /// <summary>
    /// DarkStatus.IMG, which UpdateImages sets and the library's status bar does not have yet: the item
    /// image at the right of the bar, made on first use. A real IMG member on DarkStatus takes precedence.
    /// </summary>
    static class DarkStatusImage
    {
        extension(DarkStatus bar)
        {
            public Image IMG
            {
                get
                {
                    var img = bar.GMain.Children.OfType<Image>().FirstOrDefault(x => x.Name == "IMG");
                    if (img == null)
                    {
                        img = new Image { Name = "IMG", Height = 16 };
                        Grid.SetColumn(img, 3);
                        bar.GMain.Children.Add(img);
                    }
                    return img;
                }
            }
        }
    }
}
