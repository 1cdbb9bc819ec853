/// <summary>
/// Four font choices numbered 0 to 3; the default value 0 is SIMSUN.
/// </summary>
public enum FontStyle
{
	SIMSUN,
	MSYH,
	KAITI,
	HWXK
}
