using CementTools;

/// <summary>
/// Deriving from CementMod is all this class does; it adds no members.
/// </summary>
public class tester : CementMod
{
	public tester()
	{

	}
}
