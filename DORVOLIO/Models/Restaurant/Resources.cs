namespace DORVOLIO.Models.Restaurant;

/// <summary>
/// The program's protected values (encrypted, read through Rservice.PP2012/PP2011/PP2000).
/// They are not part of the sources, so they stay empty here.
/// </summary>
public static class Resources
{
	public static string PP2012 { get; } = "";
	public static string PP2011 { get; } = "";
	public static string PP2000 { get; } = "";
}
