/*
 * Protobuf-net wire values for server kinds; each one equals ServerType's value plus 37.
 */
namespace BelreMex
{
	[ProtoBuf.ProtoContract(Name="MsgServerType")]
	public enum MsgServerType
	{
		[ProtoBuf.ProtoEnum(Name="FTP", Value=37)]
		FTP = 37,
		[ProtoBuf.ProtoEnum(Name="OTHER", Value=39)]
		OTHER = 39,
		[ProtoBuf.ProtoEnum(Name="WS", Value=38)]
		WS = 38
	}
}
