/*
 * Serializes request parameters into a caller-supplied ArrayList as pairs of a 4-byte length
 * followed by the content bytes, and counts the parameters and content bytes as it goes. Each set
 * call appends one pair. For the string "abc" it adds BitConverter.GetBytes(3) and then 3 bytes,
 * raising paramAmount by 1 and countLength by 3; the prefixes are never counted.
 */
using System;
using System.Text;
using System.Collections;
namespace BelreMex
{
    public class DRADATIAClientMessage
    {
         //基础接口请求参数总长度
        private int countLength = 0;
	//基础接口请求参数数量
	private int paramAmount = 0;
	private ArrayList paramList = null;

	public DRADATIAClientMessage( ArrayList paramList) {
		this.paramList = paramList;
	}

	/// <summary>
	/// Matches the exact runtime type; types not listed here, such as short or char, yield null,
	/// and a byte[] comes back as the same array.
	/// </summary>
	public byte[] convertObjectToByte(Object param) {
		if (param == null) {
			return null;
		}

		Type type = param.GetType();
		if (type.Equals(typeof(int))) {
			return BitConverter.GetBytes(Convert.ToInt32(param));
		} else if (type.Equals(typeof(string))) {
			string stringValue = (String) param;
            return Encoding.Default.GetBytes(stringValue);
            
		} else if (type.Equals(typeof(double))) {
			return BitConverter.GetBytes(Convert.ToDouble(param));
		} else if (type.Equals(typeof(float))) {
			return BitConverter.GetBytes(Convert.ToSingle(param));
		} else if (type.Equals(typeof(long))) {
			return BitConverter.GetBytes(Convert.ToInt64(param));
		} else if (type.Equals(typeof(Boolean))) {
			return BitConverter.GetBytes(Convert.ToBoolean(param)); 
		} else if (type.Equals(typeof(byte[]))) {
			return (byte[]) param;
		}else {
			return null;
		}

	}

	public int getParamAmount() {
		return paramAmount;
	}

	public int getParamCountLength() {
		return countLength;
	}

	/// <summary>
	/// Returns null if either side is null; [1,2] and [3] give [1,2,3].
	/// </summary>
	public byte[] mergeByteArray(byte[] source1, byte[] source2) {
		if (source1 == null || source2 == null) {
			return null;
		}

		byte[] result = new byte[source1.Length + source2.Length];
		System.Buffer.BlockCopy(source1, 0, result, 0, source1.Length);
		System.Buffer.BlockCopy(source2, 0, result, source1.Length, source2.Length);
		return result;
	}

	public void setParamLengthAndByteByFile(string fileName) {
		byte[] objBytes = ClientUtil.readFileToByteArray(fileName);
		//添加长度和内容
		this.paramList.Add(convertObjectToByte(objBytes.Length));
		this.paramList.Add(objBytes);
		this.countLength += objBytes.Length;
		this.paramAmount++;
	}

	/// <summary>
	/// Null input adds nothing; an unsupported type makes objBytes null, so objBytes.Length throws
	/// NullReferenceException.
	/// </summary>
	public void setParamLengthAndByteByObject(object inputData) {
		if (null != inputData) {
			byte[] objBytes = convertObjectToByte(inputData);
			//添加长度和内容
			this.paramList.Add(convertObjectToByte( objBytes.Length));
			this.paramList.Add(objBytes);
			this.countLength += objBytes.Length;
			this.paramAmount++;
		}
	}
    }

}
