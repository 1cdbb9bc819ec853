using System;

namespace BelreMex.anysign
{
    // Beans that the anysign classes hold as fields. No job reads or writes their members, so they carry none.
    [Serializable] public class AttachmentInfo { }
    [Serializable] public class BioFeature { }
    [Serializable] public class ClientOS { }
    [Serializable] public class Geoloca { }
    [Serializable] public class KWInfo { }
    [Serializable] public class FtpServer { }
    [Serializable] public class SyncFile { }
    [Serializable] public class ImageSize { }
    [Serializable] public class PlainData { }
}
