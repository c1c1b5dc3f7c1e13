/// <summary>
/// Plain record pairing a context-menu command id with its tag, the MenuItem it runs.
/// </summary>
class MenuEntry
{
public int CommandId;
public object Tag;
}
