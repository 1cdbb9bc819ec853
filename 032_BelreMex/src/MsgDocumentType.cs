/*
 * Protobuf-net enum that fixes wire numbers 40 to 47 for eight document kinds; the explicit
 * values, not declaration order, decide the encoding.
 */
namespace BelreMex
{
	[ProtoBuf.ProtoContract(Name="MsgDocumentType")]
	public enum MsgDocumentType
	{
		[ProtoBuf.ProtoEnum(Name="GIF", Value=42)]
		GIF = 42,
		[ProtoBuf.ProtoEnum(Name="HTML", Value=47)]
		HTML = 47,
		[ProtoBuf.ProtoEnum(Name="JPG", Value=43)]
		JPG = 43,
		[ProtoBuf.ProtoEnum(Name="JSON", Value=46)]
		JSON = 46,
		/// <summary>
		/// DocumentType.PDF is 0 but this PDF is 40, so a plain cast between the two enums does not
		/// map one onto the other.
		/// </summary>
		[ProtoBuf.ProtoEnum(Name="PDF", Value=40)]
		PDF = 40,
		[ProtoBuf.ProtoEnum(Name="PNG", Value=44)]
		PNG = 44,
		[ProtoBuf.ProtoEnum(Name="TIFF", Value=41)]
		TIFF = 41,
		[ProtoBuf.ProtoEnum(Name="XML", Value=45)]
		XML = 45
	}
}
