// Interfaces the interop declarations refer to but did not hold (written from their implementers).
using System.Runtime.InteropServices;

namespace StdFormat
{
    /// <summary>
    /// Base format. Members are inferred: the enums are its property types; the classes carry no
    /// DefaultMember, so no DispId 0; ids 3-5 belong to IStdDataFormatDisp. The Guid is a
    /// placeholder, the component's id is not known here.
    /// </summary>
    [ComImport, Guid("A5690E18-AE18-4F93-81A2-C347A9ACA31D"), TypeLibType((short)0x10d0)]
    public interface IDataFormatDisp
    {
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_Format();
        [DispId(1)]
        void set_Format([In, MarshalAs(UnmanagedType.BStr)] string pbstr);
        [DispId(2)]
        FormatType get_Type();
        [DispId(2)]
        void set_Type([In] FormatType pType);
        [DispId(6)]
        FirstDayOfWeek get_FirstDayOfWeek();
        [DispId(6)]
        void set_FirstDayOfWeek([In] FirstDayOfWeek pDay);
        [DispId(7)]
        FirstWeekOfYear get_FirstWeekOfYear();
        [DispId(7)]
        void set_FirstWeekOfYear([In] FirstWeekOfYear pWeek);
    }

    /// <summary>
    /// Base of the collection; DispIds 2-5 and -4 are IStdDataFormatsDisp's, no DefaultMember, so
    /// Count takes 1. Placeholder Guid as above.
    /// </summary>
    [ComImport, Guid("FBAA8727-E11A-44E6-938D-0844512D92F6"), TypeLibType((short)0x10d0)]
    public interface IDataFormatsDisp
    {
        [DispId(1)]
        int get_Count();
    }

    /// <summary>Type of the Add parameter (ComAliasName StdFormat.DataFormat).</summary>
    [ComImport, Guid("A5690E18-AE18-4F93-81A2-C347A9ACA31D")]
    public interface DataFormat : IDataFormatDisp { }

    // Coclass interfaces: the default interface (same Guid) plus the event source.
    [ComImport, Guid("6C51B910-900B-11D0-9484-00A0C91110ED"), CoClass(typeof(StdDataFormatClass))]
    public interface StdDataFormat : IStdDataFormatDisp, IStdDataFormatEvents_Event { }

    [ComImport, Guid("6C51B910-900B-11D0-9484-00A0C91110ED"), CoClass(typeof(StdDataFormat2Class))]
    public interface StdDataFormat2 : IStdDataFormatDisp, IStdDataFormatEvents_Event { }

    [ComImport, Guid("99FF4676-FFC3-11D0-BD02-00C04FC2FB86"), CoClass(typeof(StdDataFormatsClass))]
    public interface StdDataFormats : IStdDataFormatsDisp { }

    [ComImport, Guid("99FF4676-FFC3-11D0-BD02-00C04FC2FB86"), CoClass(typeof(StdDataFormats2Class))]
    public interface StdDataFormats2 : IStdDataFormatsDisp { }

    [ComImport, Guid("5DE7A180-91B1-11D0-9484-00A0C91110ED"), CoClass(typeof(StdDataValueClass))]
    public interface StdDataValue : IStdDataValueDisp { }

    [ComImport, Guid("5DE7A180-91B1-11D0-9484-00A0C91110ED"), CoClass(typeof(StdDataValue2Class))]
    public interface StdDataValue2 : IStdDataValueDisp { }

    /// <summary>Managed events of IStdDataFormatEvents, served by the event provider.</summary>
    [ComEventInterface(typeof(IStdDataFormatEvents), typeof(IStdDataFormatEvents_EventProvider)), TypeLibType((short)0x10), ComVisible(false)]
    public interface IStdDataFormatEvents_Event
    {
        event IStdDataFormatEvents_FormatEventHandler Format;
        event IStdDataFormatEvents_UnFormatEventHandler UnFormat;
        event IStdDataFormatEvents_ChangedEventHandler Changed;
    }

    // The provider's add_/remove_ methods serve as the event accessors.
    internal sealed partial class IStdDataFormatEvents_EventProvider
    {
        event IStdDataFormatEvents_FormatEventHandler IStdDataFormatEvents_Event.Format { add { add_Format(value); } remove { remove_Format(value); } }
        event IStdDataFormatEvents_UnFormatEventHandler IStdDataFormatEvents_Event.UnFormat { add { add_UnFormat(value); } remove { remove_UnFormat(value); } }
        event IStdDataFormatEvents_ChangedEventHandler IStdDataFormatEvents_Event.Changed { add { add_Changed(value); } remove { remove_Changed(value); } }
    }
}
