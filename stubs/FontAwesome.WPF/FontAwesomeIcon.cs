// Stands in for FontAwesome.WPF: the icon names the code uses.
namespace FontAwesome.WPF
{
    public enum FontAwesomeIcon { None }
}
