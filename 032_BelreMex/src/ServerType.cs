/// <summary>
/// Three server kinds: FTP is 0, WS is 1, OTHER is 2; the default is FTP.
/// </summary>
public enum ServerType
{
	FTP,
	WS,
	OTHER
}
