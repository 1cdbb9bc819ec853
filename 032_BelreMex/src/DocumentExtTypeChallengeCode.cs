/// <summary>
/// Has the same twenty members in the same order as DocumentExtType, so each name has the same
/// number.
/// </summary>
public enum DocumentExtTypeChallengeCode
{
	PDF,
	XML,
	JSON,
	HTML,
	IMAGETIFF,
	IMAGEGIF,
	IMAGEJPG,
	IMAGEJPEG,
	IMAGEPNG,
	MEDIAAU,
	MEDIAAIFF,
	MEDIAWAVE,
	MEDIAMIDI,
	MEDIAMP4,
	MEDIAM4V,
	MEDIA3G2,
	MEDIA3GP2,
	MEDIA3GP,
	MEDIA3GPP,
	OTHER
}
