/// <summary>
/// Twenty file kinds numbered 0 to 19; the default value 0 is PDF.
/// </summary>
public enum DocumentExtType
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
