/// <summary>
/// Ten document kinds; PDF is 0, so an unset field holds PDF.
/// </summary>
public enum DocumentType
{
	PDF,
	TIFF,
	GIF,
	JPG,
	PNG,
	JSONG,
	XML,
	JSON,
	HTML,
	OTHER
}
