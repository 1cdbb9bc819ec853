/*
 * Holds the header numbers of one request and its parameter list, set all at once by the
 * constructor or one by one through setters.
 */
using System.Collections;
namespace BelreMex
{
    public class DRADATIAReqMessage
    {
         private int businessId;
	private ArrayList paramList;
	private int paramNum;
	private int stateId;
	private int totalLength;
	private int version;

	/// <summary>
	/// Stores the values as given: nothing checks that paramNum equals paramList.Count or that
	/// totalLength matches the list, and paramList is the caller's own list, not a copy.
	/// </summary>
	public DRADATIAReqMessage( int totalLength,  int version,  int businessId,  int stateId,  int paramNum, ArrayList paramList ) {
		this.totalLength = totalLength;
		this.version = version;
		this.businessId = businessId;
		this.stateId = stateId;
		this.paramNum = paramNum;
		this.paramList = paramList;
	}

	public  int getBusinessId() {
		return businessId;
	}

	/// <summary>
	/// Returns that same list, so changes made through it show up here.
	/// </summary>
	public ArrayList getParamList() {
		return paramList;
	}

	public int getParamNum() {
		return paramNum;
	}

	public int getStateId() {
		return stateId;
	}

	public int getTotalLength() {
		return totalLength;
	}

	public int getVersion() {
		return version;
	}

	public void setBusinessId( int businessId) {
		this.businessId = businessId;
	}

	public void setParamList(ArrayList paramList){
		this.paramList = paramList;
	}

	public void setParamNum( int paramNum) {
		this.paramNum = paramNum;
	}

	public void setStateId( int stateId) {
		this.stateId = stateId;
	}

	public void setTotalLength( int totalLength) {
		this.totalLength = totalLength;
	}

	public void setVersion( int version) {
		this.version = version;
	}
    }
}
