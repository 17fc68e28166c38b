// Stand-in for MccDaq, the analog I/O board maker's driver library, which is not available here.
// It holds only the members that daqBoard and Messager call, and simulates board 0: each analog
// output channel is wired back to the analog input of the same number, and a background scan
// fills its buffer from those inputs. Any other board number, or an unknown buffer handle, gives
// a nonzero ErrorInfo.
using System;
using System.Collections.Generic;

namespace MccDaq
{
	public enum Range { Bip10Volts }
	[Flags] public enum ScanOptions { Background = 1, Continuous = 2 }
	public enum FunctionType { AiFunction }
	public enum ErrorReporting { DontPrint }
	public enum ErrorHandling { DontStop }

	public class ErrorInfo
	{
		internal const int NoErrors = 0, BadBoard = 1, BadMemHandle = 2;
		private readonly int imValue;
		private readonly string smMessage;

		internal ErrorInfo(int iValue, string sMessage)
		{
			imValue = iValue;
			smMessage = sMessage;
		}

		internal static readonly ErrorInfo OK = new ErrorInfo(NoErrors, "No error has occurred.");

		public int Value { get { return imValue; } }
		public string Message { get { return smMessage; } }
	}

	public class MccBoard
	{
		// The simulated board 0: the counts last written to each channel, and its scan.
		private static readonly Dictionary<int, short> Wires = new Dictionary<int, short>();
		private static bool bScanRunning;
		private static int iScanCount, iScanIndex;

		private readonly int imBoardNum;

		public MccBoard(int iBoardNum)
		{
			imBoardNum = iBoardNum;
		}

		public int BoardNum { get { return imBoardNum; } }

		private ErrorInfo Check()
		{
			return imBoardNum == 0 ? ErrorInfo.OK : new ErrorInfo(ErrorInfo.BadBoard, "Invalid board number " + imBoardNum + ".");
		}

		public ErrorInfo AOut(int iChannel, Range oRange, short iDataValue)
		{
			ErrorInfo eStatus = Check();
			if (eStatus.Value == ErrorInfo.NoErrors) Wires[iChannel] = iDataValue;
			return eStatus;
		}

		public ErrorInfo AIn(int iChannel, Range oRange, out short iDataValue)
		{
			ErrorInfo eStatus = Check();
			iDataValue = 0;
			if (eStatus.Value == ErrorInfo.NoErrors) Wires.TryGetValue(iChannel, out iDataValue);
			return eStatus;
		}

		/// <summary>
		/// Fills the buffer with iCount samples taken in turn from channels iLowChan to iHighChan,
		/// and reports the scan as running until StopBackground.
		/// </summary>
		public ErrorInfo AInScan(int iLowChan, int iHighChan, int iCount, ref int iRate, Range oRange, int iMemHandle, ScanOptions oOptions)
		{
			ErrorInfo eStatus = Check();
			if (eStatus.Value != ErrorInfo.NoErrors) return eStatus;
			short[] iBuffer;
			if (!MccService.Buffers.TryGetValue(iMemHandle, out iBuffer))
				return MccService.BadHandle(iMemHandle);
			int iChannels = iHighChan - iLowChan + 1;
			for (int i = 0; i < iCount; i++)
			{
				short iValue;
				Wires.TryGetValue(iLowChan + i % iChannels, out iValue);
				iBuffer[i] = iValue;
			}
			bScanRunning = true;
			iScanCount = iCount;
			// The index of the first sample of the last complete pass over the channels.
			iScanIndex = iCount - iChannels;
			return eStatus;
		}

		public ErrorInfo GetStatus(out short iStatus, out int iCurCount, out int iCurIndex, FunctionType oFunction)
		{
			iStatus = (short)(bScanRunning ? 1 : 0);
			iCurCount = iScanCount;
			iCurIndex = iScanIndex;
			return Check();
		}

		public ErrorInfo StopBackground(FunctionType oFunction)
		{
			ErrorInfo eStatus = Check();
			if (eStatus.Value == ErrorInfo.NoErrors) bScanRunning = false;
			return eStatus;
		}
	}

	public static class MccService
	{
		internal static readonly Dictionary<int, short[]> Buffers = new Dictionary<int, short[]>();
		private static int imLastHandle;

		internal static ErrorInfo BadHandle(int iMemHandle)
		{
			return new ErrorInfo(ErrorInfo.BadMemHandle, "Invalid memory handle " + iMemHandle + ".");
		}

		public static ErrorInfo DeclareRevision(ref float fRevision)
		{
			return ErrorInfo.OK;
		}

		public static ErrorInfo ErrHandling(ErrorReporting oReporting, ErrorHandling oHandling)
		{
			return ErrorInfo.OK;
		}

		public static int WinBufAlloc(int iNumPoints)
		{
			Buffers.Add(++imLastHandle, new short[iNumPoints]);
			return imLastHandle;
		}

		public static ErrorInfo WinBufFree(int iMemHandle)
		{
			return Buffers.Remove(iMemHandle) ? ErrorInfo.OK : BadHandle(iMemHandle);
		}

		/// <summary>
		/// Copies iCount samples from iFirstPoint on into the array whose first element is passed.
		/// </summary>
		public static unsafe ErrorInfo WinBufToArray(int iMemHandle, ref short iFirstElement, int iFirstPoint, int iCount)
		{
			short[] iBuffer;
			if (!Buffers.TryGetValue(iMemHandle, out iBuffer)) return BadHandle(iMemHandle);
			fixed (short* pDest = &iFirstElement)
			{
				for (int i = 0; i < iCount; i++)
					pDest[i] = iBuffer[iFirstPoint + i];
			}
			return ErrorInfo.OK;
		}
	}
}
