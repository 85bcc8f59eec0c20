/*
 * Holds the program's shared state as public static fields, so any code in the assembly reads and
 * writes the same flags, counters and buffers without passing them around, and nothing here guards
 * concurrent access.
 */
using Microsoft.VisualBasic;
using System.Windows.Forms;

namespace ACnet
{
	internal sealed class varPublic
	{
		static public byte runFlg;
		static public byte dsFlg;

		static public int PBdats;
		static public int CBdats;

		static public int idftAvg_man;
		static public int iStretch_man;
		static public int playLim_man;
		static public int captureLimit_man;
		static public int fstExt_man;
		/// <summary>
		/// Starts null, unlike the arrays below, so it must be assigned before any element is read
		/// or written.
		/// </summary>
		static public short[] dataBuf;
		static public short dft_n;
		static public short updt2byte;
		/// <summary>
		/// Sized 513 for indices 0 to 512.
		/// </summary>
		static public int[] gui = new int[513];
		/// <summary>
		/// Sized 257 for indices 0 to 256, the same length as vc and er_sav.
		/// </summary>
		static public short[] er = new short[257];
		static public short[] vc = new short[257];
		static public short[] Nary = new short[265];
		static public int fps;
		static public short invol;
		static public float outvol;
		static public byte brainByp;
		/// <summary>
		/// Same length as er but int-typed, so every er element fits here without narrowing.
		/// </summary>
		static public int[] er_sav = new int[257];
		static public byte inMon;
		static public long ids;
		static public byte dtStep;
		static public byte nifStep;
		static public string dFtName;
		static public byte silntSleep;
		static public byte dFtPlay;
		static public long nextSleep;
		static public int ftot;
		/// <summary>
		/// Typed object, so it starts null and any value type stored in it is boxed.
		/// </summary>
		static public object stopRunFlg;
		static public byte dFtPlayRwFlg;
		static public byte tpStep;
	}
}
