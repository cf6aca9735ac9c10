/*
 * Defines tester as a CementMod subclass whose public constructor does nothing.
 */
using CementTools;

public partial class tester : CementMod
{
	public tester()
	{

	}
}
