namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// Kind of a file uploaded to the business back end (DataInterface.UploadBusinessData); ID card data goes up as 1.
    /// </summary>
    public enum FileType
    {
        mediealInfo = 0
    }
}
