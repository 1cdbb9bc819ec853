' Measures one block of code at a time. Initialize raises process and thread priority and creates
' the shared Stopwatch. TimerStart forces a full collection and records baseline collection
' counts, thread cycle time and the clock. TimerStop turns those baselines into differences, and
' WriteLog writes the latest differences under a label the caller gives. All state is shared, so
' calls must run in the order Initialize, TimerStart, TimerStop, WriteLog, and only one
' measurement can be open at a time.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' 用于测频效率
''' </summary>
''' <remarks></remarks>
Public Class CodeTimer
	''' <summary>
	''' 定义日志文件
	''' </summary>
	''' <remarks></remarks>
	Private Shared LogFile As String = Application.StartupPath & "\RunTimeInfo.txt"
	''' <summary>
	''' 记录GC的次数
	''' </summary>
	''' <remarks></remarks>
	Private Shared gcCounts() As Integer
	Private Shared watch As Stopwatch
	Private Shared cycleCount As ULong
	Private Shared GengcCount() As Integer
	Private Shared cpuCycles As String
	Private Shared ElapseTime As String
	<DllImport("kernel32.dll")> _
		Public Shared Function QueryThreadCycleTime(ByVal threadHandle As IntPtr, ByRef cycleTime As ULong) As Boolean
	End Function

	<DllImportAttribute("kernel32.dll")> _
		Public Shared Function GetCurrentThread() As IntPtr
	End Function

	''' <summary>
	''' 设置进程优先级
	''' </summary>
	''' <remarks></remarks>
	Public Shared Sub Initialize()
		Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.High
		Thread.CurrentThread.Priority = ThreadPriority.Highest
		watch = New Stopwatch
	End Sub
	''' <summary>
	''' Fails with a null reference if Initialize has not yet created watch. The stopwatch starts
	''' last so that the forced collection and the bookkeeping above are not timed.
	''' </summary>
	Public Shared Sub TimerStart()
		' Clean up to prevent a collection during our timing
		GC.Collect(GC.MaxGeneration, GCCollectionMode.Forced)

		' Record GC numbers
		ReDim gcCounts(GC.MaxGeneration)
		For i As Integer = 0 To GC.MaxGeneration
			gcCounts(i) = GC.CollectionCount(i)
		Next

		cycleCount = GetCycleCount()
		watch.Reset()
		watch.Start()
	End Sub
	Public Shared Sub TimerStop()
		' Cycle time is counted per thread, so this difference only means something when
		' TimerStart ran on this same thread.
		cpuCycles = CStr(GetCycleCount() - cycleCount)
		watch.Stop()
		ElapseTime = watch.Elapsed.TotalSeconds.ToString
		ReDim GengcCount(GC.MaxGeneration)
		For i As Integer = 0 To GC.MaxGeneration
			GengcCount(i) = GC.CollectionCount(i) - gcCounts(i)
		Next

	End Sub
	Public Shared Sub WriteLog(ByVal strLogName As String)
		FileLib.WriteToFile(LogFile, strLogName, True)
		FileLib.WriteToFile(LogFile, "cpucycles:" & cpuCycles, True)
		FileLib.WriteToFile(LogFile, "elapsetime:" & ElapseTime, True)
		For i As Integer = 0 To GengcCount.Length - 1
			FileLib.WriteToFile(LogFile, String.Format("gen{0}:{1}", i, GengcCount(i)), True)
		Next
		FileLib.WriteToFile(LogFile, "-----------------------", True)
	End Sub
	Private Shared Function GetCycleCount() As ULong
		Dim cc As ULong = 0
		QueryThreadCycleTime(GetCurrentThread, cc)
		Return cc
	End Function

End Class
