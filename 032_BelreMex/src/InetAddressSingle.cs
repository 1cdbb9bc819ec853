/*
 * Parses "host:port" strings into a host-to-port map held by one shared instance; later
 * getInstance calls return it and ignore their argument.
 */
using System;
using System.Collections.Generic;

namespace BelreMex
{
    public class InetAddressSingle
    {
        //服务配置信息 
        public Dictionary<string,int> addressMap = null;
	public static InetAddressSingle single = null;

	public  InetAddressSingle( string[] inetAddress) {
		addressMap = new Dictionary<string,int>();
		for ( int i = 0; i < inetAddress.Length; i++) {
			string[] is0 = inetAddress[i].Split(':');
			addressMap.Add(is0[0], Convert.ToInt32(is0[1]));
		}
	}

	public Dictionary<string,int> getAddressMap() {
		return addressMap;
	}

	public static InetAddressSingle getInstance( string[] inetAddress) {
		if (single == null) {
			single = new InetAddressSingle(inetAddress);
		}
		return single;
	}
    }
}
