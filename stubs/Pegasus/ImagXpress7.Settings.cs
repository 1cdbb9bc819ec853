// Stand-in for Pegasus ImagXpress 7: the settings 028's designers give the viewer. They are kept as set and change nothing in this stand-in.
using System.Drawing;

namespace PegasusImaging.WinForms.ImagXpress7
{
    public enum enumAddOnBehavior { AddOnDefault, IPA_ADDONVERTICAL, imageStandard = AddOnDefault }
    public enum enumAlignH { TBar_Default, Center, AH_CENTER = Center }
    public enum enumAlignV { TBar_Default, Center, AV_BOTTOM }
    public enum enumAsyncPriority { AsyncPriorityNormal, IP_PRIORITY_NORMAL = AsyncPriorityNormal, asyncNormal = AsyncPriorityNormal }
    public enum enumAutoSize { AutoSizeDisable, AutoSizeControlOnImage, IP_AUTOSIZE_NONE = AutoSizeDisable }
    public enum enumBorderType { BorderNone, BorderSingle, BDR_BAND_2 }
    public enum enumCancelMode { cnclWithError, cancelReset, IP_CANCELMODE_ALL }
    public enum enumCompressInMemory { CompressInMemoryDefault, compSafetyNet, IP_COMPMEM_NONE = CompressInMemoryDefault }
    public enum enumPicDisplayMode { PicDisplayMode_Normal, DisplayFit, DM_HIQUALITY }
    public enum enumFillStyle { FSNone, TransparentFillStyle = FSNone, IP_FILL_TRANSPARENT = FSNone }
    public enum enumDrawMode { Copy_Pen, IP_DM_XORPEN, idmNoOp }
    public enum enumBorderStyle { Solid, SolidLine = Solid, IP_BS_INSIDEFRAME }
    public enum enumEdition { Evaluation, Express, ID_PROEDITION }
    public enum enumEvaluationMode { None, NoEval = None, IP_EVAL_EXPIREMSG }
    public enum enumFTPMode { ModeDefault, IP_FTP_NORMAL = ModeDefault, SendReceiveIMAGE }
    public enum enumFileOffsetUse { ReadFromBOF, UseBuffer, IP_FILE_OFFSET }
    public enum enumIRes { resDPI, PIC_PIXELSPERINCH = resDPI, IR_NCOLSPERINCH }
    public enum enumLoadRotated { LoadOriginal, Rotated0 = LoadOriginal, IP_LOAD_ROTATED_NONE = LoadOriginal }
    public enum enumLoadThumbnail { LoadFullImage, Thumb_Default = LoadFullImage, IP_LTU_NONE = LoadFullImage }
    public enum enumOLEDropMode { IP_ODM_NONE, Manual }
    public enum enumPalette { UseFile, Palette_Global, IP_PAL_NOCHANGE }
    public enum enumGIFType { Gif89a, GIF_87A, SaveGIF87a = GIF_87A }
    public enum enumProgressionOrder { LRCP, OrderLRCP = LRCP, JP2_LRCP = LRCP }
    public enum enumJP2Type { JP2, JP2_JP2 = JP2, JP2_FILE_FORMAT = JP2 }
    public enum enumSaveJPEGSubSampling { Samp420, Save2x1_1x1_1x1, JPEG_SSAMP_1x1 }
    public enum enumSaveLJPCompMethod { LJP_DEFAULT, MethodH, LJP_METHOD_1 }
    public enum enumSaveLJPCompType { Lossless, LJP_TYPE_LOSSLESS = Lossless, LJP_RESERVED }
    public enum enumPortableType { Portable_Raw, BW, PBM_RAW = Portable_Raw, PGM_RAW = Portable_Raw, PPM_RAW = Portable_Raw }
    public enum enumSavePDFCompression { PDF_COMP_AUTO, Uncompressed, CompCCITT_G4 }
    public enum enumSaveTIFFByteOrder { ByteOrderDefault, IP_BO_LITTLEENDIAN, MotorolaToMotorola }
    public enum enumSaveTIFFCompression { TiffCompDefault, SaveTiffCompressionNone, COMP_LZW }
    public enum enumTransparencyMatch { NoTransparency, IP_TRANSPARENT_NOMATCH = NoTransparency, tmExact }
    public enum enumGrayMode { ggmStandard, Gray = ggmStandard, IP_GM_REGULAR = ggmStandard }

    public partial class PICImagXpress
    {
        public enumAddOnBehavior AddOnBehavior { get; set; }
        public enumAlignH AlignH { get; set; }
        public enumAlignV AlignV { get; set; }
        public int AspectX { get; set; }
        public int AspectY { get; set; }
        /// <summary>
        /// Async only stores the flag, since no image is loaded here in either mode. The real
        /// control loads images on background threads when it is true.
        /// </summary>
        public bool Async { get; set; }
        public bool AsyncCancelOnClose { get; set; }
        public int AsyncMaxThreads { get; set; }
        public enumAsyncPriority AsyncPriority { get; set; }
        public bool AutoClose { get; set; }
        public bool AutoInvalidate { get; set; }
        public new enumAutoSize AutoSize { get; set; }
        public enumBorderType BorderType { get; set; }
        public bool CancelLoad { get; set; }
        public enumCancelMode CancelMode { get; set; }
        public bool CancelRemove { get; set; }
        public enumCompressInMemory CompressInMemory { get; set; }
        public int CropX { get; set; }
        public int CropY { get; set; }
        public bool DisplayError { get; set; }
        public enumPicDisplayMode DisplayMode { get; set; }
        public Color DrawFillColor { get; set; }
        public enumFillStyle DrawFillStyle { get; set; }
        public enumDrawMode DrawMode { get; set; }
        public enumBorderStyle DrawStyle { get; set; }
        public int DrawWidth { get; set; }
        public enumEdition Edition { get; set; }
        public enumEvaluationMode EvalMode { get; set; }
        public enumFTPMode FTPMode { get; set; }
        /// <summary>
        /// The FTP settings are never used because nothing is transferred here, whereas the real
        /// control uses them when loading from an FTP address.
        /// </summary>
        public string FTPPassword { get; set; }
        public string FTPUserName { get; set; }
        public enumFileOffsetUse FileOffsetUse { get; set; }
        public int FileTimeout { get; set; }
        public enumIRes IResUnits { get; set; }
        public int IResX { get; set; }
        public int IResY { get; set; }
        public bool JPEGCosited { get; set; }
        public bool JPEGEnhDecomp { get; set; }
        public string LZWPassword { get; set; }
        public bool LoadResizeEnabled { get; set; }
        public int LoadResizeHeight { get; set; }
        public bool LoadResizeMaintainAspectRatio { get; set; }
        public int LoadResizeWidth { get; set; }
        public enumLoadRotated LoadRotated { get; set; }
        public enumLoadThumbnail LoadThumbnail { get; set; }
        public bool ManagePalette { get; set; }
        public int MaxHeight { get; set; }
        public int MaxWidth { get; set; }
        public int MinHeight { get; set; }
        public int MinWidth { get; set; }
        public bool Multitask { get; set; }
        public bool Notify { get; set; }
        public int NotifyDelay { get; set; }
        public enumOLEDropMode OLEDropMode { get; set; }
        public bool OwnDIB { get; set; }
        public bool PDFSwapBlackandWhite { get; set; }
        public string PFileName { get; set; }
        public string PICPassword { get; set; }
        public int Pages { get; set; }
        public enumPalette Palette { get; set; }
        public bool Persistence { get; set; }
        public bool PictureEnabled { get; set; }
        public bool PrinterBanding { get; set; }
        public bool ProgressEnabled { get; set; }
        public int ProgressPct { get; set; }
        public string ProxyServer { get; set; }
        /// <summary>
        /// Nothing in this stub reports an error, so this flag has no effect, while the real
        /// control throws on errors when it is true.
        /// </summary>
        public bool RaiseExceptions { get; set; }
        /// <summary>
        /// The Save settings from here on are only stored: this stub writes no file, while the real
        /// control applies them when saving the matching format.
        /// </summary>
        public int SaveCompressSize { get; set; }
        public short SaveEXIFThumbnailSize { get; set; }
        public bool SaveGIFInterlaced { get; set; }
        public enumGIFType SaveGIFType { get; set; }
        public int SaveJLSInterLeave { get; set; }
        public int SaveJLSMaxValue { get; set; }
        public int SaveJLSNear { get; set; }
        public int SaveJLSPoint { get; set; }
        public enumProgressionOrder SaveJP2Order { get; set; }
        public enumJP2Type SaveJP2Type { get; set; }
        public short SaveJPEGChromFactor { get; set; }
        public bool SaveJPEGGrayscale { get; set; }
        public short SaveJPEGLumFactor { get; set; }
        public bool SaveJPEGProgressive { get; set; }
        public enumSaveJPEGSubSampling SaveJPEGSubSampling { get; set; }
        public enumSaveLJPCompMethod SaveLJPCompMethod { get; set; }
        public enumSaveLJPCompType SaveLJPCompType { get; set; }
        public short SaveLJPPrediction { get; set; }
        public enumPortableType SavePBMType { get; set; }
        public enumSavePDFCompression SavePDFCompression { get; set; }
        public bool SavePDFSwapBlackandWhite { get; set; }
        public enumPortableType SavePGMType { get; set; }
        public bool SavePNGInterlaced { get; set; }
        public enumPortableType SavePPMType { get; set; }
        public enumSaveTIFFByteOrder SaveTIFFByteOrder { get; set; }
        public enumSaveTIFFCompression SaveTIFFCompression { get; set; }
        public int SaveTIFFRowsPerStrip { get; set; }
        public int SaveTileHeight { get; set; }
        public int SaveTileWidth { get; set; }
        public bool SaveToBuffer { get; set; }
        public Color SaveTransparencyColor { get; set; }
        public enumTransparencyMatch SaveTransparent { get; set; }
        public short SaveWSQBlack { get; set; }
        public int SaveWSQQuant { get; set; }
        public short SaveWSQWhite { get; set; }
        public bool ScaleResizeToGray { get; set; }
        public int ScrollBarLargeChangeH { get; set; }
        public int ScrollBarLargeChangeV { get; set; }
        public int ScrollBarSmallChangeH { get; set; }
        public int ScrollBarSmallChangeV { get; set; }
        public bool ShowHourglass { get; set; }
        public bool SpecialTIFFHandling { get; set; }
        public int TIFFIFDOffset { get; set; }
        public string TWAINManufacturer { get; set; }
        public string TWAINProductFamily { get; set; }
        public string TWAINProductName { get; set; }
        public string TWAINVersionInfo { get; set; }
        public int Timer { get; set; }
        /// <summary>
        /// The View settings from here on are only stored: nothing is drawn, while the real control
        /// applies them to the displayed image.
        /// </summary>
        public bool ViewAntialias { get; set; }
        public short ViewBrightness { get; set; }
        public short ViewContrast { get; set; }
        public bool ViewDithered { get; set; }
        public enumGrayMode ViewGrayMode { get; set; }
        public bool ViewProgressive { get; set; }
        public bool ViewSmoothing { get; set; }
        public bool ViewUpdate { get; set; }
        public bool WMFConvert { get; set; }
    }
}
