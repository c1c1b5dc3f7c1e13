using System.Windows.Forms;
using Cef3;
namespace Startup2
{
    /// <summary>
    /// Plain record pairing a status code with an arbitrary tag.
    /// </summary>
    class MenuEntry
    {
public int StatusCode;
public object Tag;
}
}
