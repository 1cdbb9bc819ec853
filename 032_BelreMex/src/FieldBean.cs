/*
 * Carries the settings for placing one seal: which certificate and seal to use, a keyword, a
 * corner position with x and y offsets, an area size and an optional image. Each field is public
 * and has a get/set pair that reads or writes it with no checks.
 */
namespace BelreMex
{
    public class FieldBean
    {   
	
	public string certSN;// 指定使用证书,证书序列号
	
	/// <summary>
	/// The offsets start at 0, and sealWidth and sealHeight start at 0f because C# zero-initializes
	/// numeric fields that have no initializer.
	/// </summary>
	public int heightMoveSize = 0;// 指定盖章偏移位置y
	
	public byte[ ] imageBty;// 印章图片数据字节数组

        public string isPrint;// 是否打印,0或者空为不打印,1表示打印
	
	public string keyword;// 用于盖章的关键字
	
	public int moveSize = 0;// 指定盖章偏移位置x
	
	/// <summary>
	/// Starts as "3", while the other string fields start as null; setMoveType stores any text, so
	/// a value outside "0" to "4" is accepted here.
	/// </summary>
	public string moveType = "3";// 指定盖章位置 0左上 1右上 2左下 3右下 4中间
	
	public string ruleNum;// 坐标计算规则
	
	public float sealHeight;// 在签署域中指定签署印章区域的高度
	
	public string sealImg;// 印章唯一标识符/印章图片BASE64格式
	
	public float sealWidth;// 在签署域中指定签署印章区域的宽度
        /// <summary>
        /// A compile-time constant that is not stored per instance; nothing in this class reads it.
        /// </summary>
        public const long serialVersionUID = -7778783392598595449L;
	
	public string serverSealNum;// 印章编号
	
	public string tssCertSN;// 时间戳证书序列号

public string getCertSN(){
        return this.certSN;
         }


public int getHeightMoveSize(){
        return this.heightMoveSize;
         }


public byte[ ] getImageBty(){
        return this.imageBty;
         }

 public string getIsPrint()
{
return this.isPrint;
}

 public string getKeyword()
{
return this.keyword;
}


public int getMoveSize(){
        return this.moveSize;
         }


public string getMoveType(){
        return this.moveType;
         }

 public string getRuleNum()
{
return this.ruleNum;
}


public float getSealHeight(){
        return this.sealHeight;
         }

 public string getSealImg()
{
return this.sealImg;
}


public float getSealWidth(){
        return this.sealWidth;
         }

 public string getServerSealNum()
{
return this.serverSealNum;
}

 public string getTssCertSN()
{
return this.tssCertSN;
}

public void setCertSN(string certSN){
        this.certSN = certSN;
         }


public void setHeightMoveSize( int heightMoveSize){
        this.heightMoveSize = heightMoveSize;
         }


/// <summary>
/// Stores the caller's array reference, so later changes to that array are seen through
/// getImageBty.
/// </summary>
public void setImageBty(byte[]  imageBty){
        this.imageBty = imageBty;
         }

 public void setIsPrint(string isPrint)
{
this.isPrint = isPrint;
}

 public void setKeyword(string keyword)
{
this.keyword = keyword;
}


public void setMoveSize( int moveSize){
        this.moveSize = moveSize;
         }


public void setMoveType(string moveType){
        this.moveType = moveType;
         }

 public void setRuleNum(string ruleNum)
{
this.ruleNum = ruleNum;
}


public void setSealHeight(float sealHeight){
        this.sealHeight = sealHeight;
         }

 public void setSealImg(string sealImg)
{
this.sealImg = sealImg;
}


public void setSealWidth(float sealWidth){
        this.sealWidth = sealWidth;
         }

 public void setServerSealNum(string serverSealNum)
{
this.serverSealNum = serverSealNum;
}

 public void setTssCertSN(string tssCertSN)
{
this.tssCertSN = tssCertSN;
} }
}
