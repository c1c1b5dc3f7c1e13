/*
 * Keeps only the last string passed to Visit; CapturedText starts as an empty string.
 */
using System.Windows.Forms;
using Cef3;
namespace StringCapture
{
    class StringCaptureVisitor : Cef3.CefStringVisitor
    {

protected override void Visit(string value)
{
CapturedText = value;
}
internal object CapturedText;
public StringCaptureVisitor()
{
CapturedText = string.Empty;
}
}
}
