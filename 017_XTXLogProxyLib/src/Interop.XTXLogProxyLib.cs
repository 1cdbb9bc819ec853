/*
 * Keeps a COM object's connection point container and, once Init runs, the connection point for
 * one event interface plus an empty list for sink helpers; the constructor only stores the
 * container, so the lookup is deferred until Init is called.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.CompilerServices;

namespace XTXLogProxyLib
{
	#region 事件包装类

	//////////////////////////////////////////////////////////////////////////
	// 包装的事件接口类
	//////////////////////////////////////////////////////////////////////////
	internal sealed partial class _IXTXLogProxyCOMEvents_EventProvider : global::XTXLogProxyLib._IXTXLogProxyCOMEvents_Event, IDisposable
	{
		//////////////////////////////////////////////////////////////////////////
		// 成员变量
		//////////////////////////////////////////////////////////////////////////
		private IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Null until Init runs; Init then sets it to an empty list.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			IConnectionPoint pcp = null;
			Guid guid = new Guid(new byte[]
			{
				18,
				63,
				250,
				7,
				203,
				241,
				236,
				69,
				180,
				153,
				202,
				91,
				232,
				174,
				2,
				32
			});
			// A failing HRESULT here, such as an unsupported interface, surfaces as an exception,
			// so the fields below stay unset.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pcp);
			this.m_ConnectionPoint = (IConnectionPoint)pcp;
			this.m_aEventSinkHelpers = new ArrayList();
		}

		public _IXTXLogProxyCOMEvents_EventProvider(object container)
		{
			// Throws InvalidCastException if the object does not implement
			// IConnectionPointContainer.
			this.m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		public void Dispose()
		{
			// Calls the Finalize method declared on object on this instance through reflection,
			// before suppressing later finalization.
			typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
	#endregion

}
