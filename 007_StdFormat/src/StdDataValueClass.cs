/*
 * Wraps a COM class whose only members are a runtime-forwarded Value get/set pair, marshaled as
 * VARIANTs.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace StdFormat
{
	/// <summary>
	/// DefaultMember and DispId 0 make Value the default dispatch member.
	/// </summary>
	[ComImport, Guid("2B11E9B0-9F09-11D0-9484-00A0C91110ED"), DefaultMember("Value")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StdDataValueClass : IStdDataValueDisp, StdDataValue
	{
		/// <summary>
		/// Passed by reference but marshaled inward only.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0)]
		public virtual extern void set_Value([MarshalAs(UnmanagedType.Struct), In] ref object pvar);

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_Value();
	}
}
