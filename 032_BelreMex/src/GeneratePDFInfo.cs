/*
 * Bundles a document's content bytes, file path, style id, style content and type, with plain
 * get/set pairs.
 */
using System;

namespace BelreMex
{
    /// <summary>
    /// [Serializable] lets runtime serializers write every instance field; the const
    /// serialVersionUID is static and so is not written.
    /// </summary>
    [Serializable]
    public class GeneratePDFInfo
    {
        public byte[] docContent;
	
    public string docFilePath = "";

	public string docStyleTid = "";
	
    /// <summary>
    /// Starts as "HTML"; both string paths start as "", while the byte arrays start as null.
    /// </summary>
    public string documentExtType = "HTML";

	public byte[] docStyleContent;
        public const long serialVersionUID = 1926303378468466210L;

 public byte[] getDocContent()
{
return this.docContent;
}

 public string getDocFilePath()
{
return this.docFilePath;
}

 public byte[] getDocStyleContent()
{
return this.docStyleContent;
}

 public string getDocStyleTid()
{
return this.docStyleTid;
}

 public string getDocumentExtType()
{
return this.documentExtType;
}

public void setDocContent(byte[] docContent){
        this.docContent = docContent;
         }

 public void setDocFilePath(string docFilePath)
{
this.docFilePath = docFilePath;
}

public void setDocStyleContent(byte[] docStyleContent){
        this.docStyleContent = docStyleContent;
         }

 public void setDocStyleTid(string docStyleTid)
{
this.docStyleTid = docStyleTid;
}

 public void setDocumentExtType(string documentExtType)
{
this.documentExtType = documentExtType;
} }
}
