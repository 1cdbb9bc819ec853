/*
 * Holds the options for drawing one seal image: texts for the top, bottom, center and a second
 * center line, a template id, a type, a display mode, a size and an aspect-ratio flag. Fields are
 * public, and the get/set pairs read or write them with no checks.
 */
namespace BelreMex
{
    public class SignSealImageBean
    {   
	
	public string centerFlag;// 传入的印章展示方式
	
	/// <summary>
	/// Defaults to false; its getter is named isEqualProportion, not getEqualProportion.
	/// </summary>
	public bool equalProportion;// 是否等比例输出
	
	public string footWords;// 传入的印章底部文字
	
	public string headWords;// 传入的印章顶部文字
	
	/// <summary>
	/// width and heigth start at 0f and sealType at 0 until set, since they have no initializer.
	/// </summary>
	public float heigth;// 传入的印章高度
	
	public string mainCenterWords;// 传入的印章中心文字
	
	public int sealType;// 传入的印章类型

        public string subCenterWords;// 传入的印章辅助文字
	
	public string tempId;// 传入的印章模板编号
	
	public float width;// 传入的印章宽度

        public string getCenterFlag()
{
return this.centerFlag;
}

 public string getFootWords()
{
return this.footWords;
}

 public string getHeadWords()
{
return this.headWords;
}

 public float getHeigth()
{
return this.heigth;
}

 public string getMainCenterWords()
{
return this.mainCenterWords;
}

 public int getSealType()
{
return this.sealType;
}

 public string getSubCenterWords()
{
return this.subCenterWords;
}

 public string getTempId()
{
return this.tempId;
}

 public float getWidth()
{
return this.width;
}

 public bool isEqualProportion()
{
return this.equalProportion;
}

public void setCenterFlag(string centerFlag){
        this.centerFlag = centerFlag;
         }


public void setEqualProportion(bool equalProportion){
        this.equalProportion = equalProportion;
         }


public void setFootWords(string footWords){
        this.footWords = footWords;
         }


public void setHeadWords(string headWords){
        this.headWords = headWords;
         }


public void setHeigth(float heigth){
        this.heigth = heigth;
         }


public void setMainCenterWords(string mainCenterWords){
        this.mainCenterWords = mainCenterWords;
         }


/// <summary>
/// Takes an int, while tempId and centerFlag are strings, so setSealType accepts any int value.
/// </summary>
public void setSealType( int sealType){
        this.sealType = sealType;
         }


public void setSubCenterWords(string subCenterWords){
        this.subCenterWords = subCenterWords;
         }


public void setTempId(string tempId){
        this.tempId = tempId;
         }


public void setWidth(float width){
        this.width = width;
         }
    }

}
