namespace BelreMex
{
	/// <summary>
	/// Declared in BelreMex, unlike the enums above, which sit in the global namespace.
	/// </summary>
	public enum ENTITYType
	{
		PDF,
		DOC,
		DOCX,
		HTML
	}
}
