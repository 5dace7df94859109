/*
 * Declares managed wrappers for a COM data-formatting library, plus a helper that turns the
 * library's connection-point events into .NET events. The dispatch interfaces and ComImport
 * classes pass each property and method to the COM object by dispatch ID. Getter and setter pairs
 * share one ID, and VARIANT values cross as object. When a handler is attached,
 * IStdDataFormatEvents_EventProvider finds the event connection point on first use, advises it
 * with a new sink helper holding only that handler, and keeps the helper so removal can unadvise
 * it by cookie. When the last sink is removed, the connection point is released and looked up
 * again on the next attach.
 */
using StdFormat;
using System;
using System.Runtime.InteropServices;


namespace StdFormat
{
    /// <summary>
    /// Outgoing event interface that the COM object calls. InterfaceTypeAttribute value 2 makes it
    /// a pure IDispatch interface, so calls arrive by each member's DispId rather than by vtable
    /// order.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImport]
    [global::System.Runtime.InteropServices.Guid("C2F13ED0-91B0-11D0-9484-00A0C91110ED")]
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute((short)2)]
    [global::System.Runtime.InteropServices.TypeLibType((short)0x1010)]
    public interface IStdDataFormatEvents
    {
        /// <summary>
        /// Dispatch ID 1. The value object arrives as an interface, so a handler can read it with
        /// get_Value and write it back with set_Value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1)]
        void Format([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::StdFormat.IStdDataValueDisp DataValue);
        [global::System.Runtime.InteropServices.DispId(2)]
        void UnFormat([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::StdFormat.IStdDataValueDisp DataValue);
        /// <summary>
        /// Dispatch ID 3 carries no arguments, so a handler learns only that the event fired.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(3)]
        void Changed();
    }

    /// <summary>
    /// Value holder passed to the event handlers. DefaultMember("Value") and dispatch ID 0 on both
    /// accessors make Value its default property, so late-bound callers can read or assign the
    /// object itself.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("5DE7A180-91B1-11D0-9484-00A0C91110ED"), global::System.Reflection.DefaultMember("Value"), global::System.Runtime.InteropServices.ComImport, global::System.Runtime.InteropServices.TypeLibType((short)0x10d0)]
    public interface IStdDataValueDisp
    {
        /// <summary>
        /// The setter takes the VARIANT by reference and the getter returns one. Both use dispatch
        /// ID 0, so together they form one property.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(0)]
        void set_Value([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [global::System.Runtime.InteropServices.DispId(0)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object get_Value();
    }

    /// <summary>
    /// Values are implicit and start at zero, so member order is the contract with the COM side:
    /// fmtGeneral is 0, fmtCustom is 1 and fmtBytes is 6. Inserting or reordering a member changes
    /// the number that set_Type sends.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("D23CBFF0-9010-11D0-9484-00A0C91110ED")]
    public enum FormatType
    {
        fmtGeneral,
        fmtCustom,
        fmtPicture,
        fmtObject,
        fmtCheckbox,
        fmtBoolean,
        fmtBytes
    }

    /// <summary>
    /// fmtWeekUseSystem is 0 and fmtFirstFullWeek is 3; the integers, not the names, reach
    /// set_FirstWeekOfYear.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("91F625B1-9C13-11D0-9484-00A0C91110ED")]
    public enum FirstWeekOfYear
    {
        fmtWeekUseSystem,
        fmtFirstJan1,
        fmtFirstFourDays,
        fmtFirstFullWeek
    }

    /// <summary>
    /// fmtDayUseSystem takes 0, which shifts the days so fmtSunday is 1 and fmtSaturday is 7.
    /// Mapping these to System.DayOfWeek, where Sunday is 0, therefore means subtracting one.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("91F625B0-9C13-11D0-9484-00A0C91110ED")]
    public enum FirstDayOfWeek
    {
        fmtDayUseSystem,
        fmtSunday,
        fmtMonday,
        fmtTuesday,
        fmtWednesday,
        fmtThursday,
        fmtFriday,
        fmtSaturday
    }

    /// <summary>
    /// Adds three VARIANT properties to the base format interface, each a getter and setter pair
    /// under one dispatch ID: TrueValue 3, FalseValue 4, NullValue 5. StdDataFormatClass and
    /// StdDataFormat2Class declare the same IDs.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("6C51B910-900B-11D0-9484-00A0C91110ED"), global::System.Runtime.InteropServices.TypeLibType((short)0x10d0), global::System.Runtime.InteropServices.ComImport]
    public interface IStdDataFormatDisp : IDataFormatDisp
    {
        [global::System.Runtime.InteropServices.DispId(3)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        object get_TrueValue();
        [global::System.Runtime.InteropServices.DispId(3)]
        void set_TrueValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.InteropServices.DispId(4)]
        object get_FalseValue();
        [global::System.Runtime.InteropServices.DispId(4)]
        void set_FalseValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.InteropServices.DispId(5)]
        object get_NullValue();
        [global::System.Runtime.InteropServices.DispId(5)]
        void set_NullValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
    }

    /// <summary>
    /// Delegate shapes for the three events. They mirror the IStdDataFormatEvents members one for
    /// one, so a sink helper can forward its arguments unchanged. ComVisible(false) keeps them out
    /// of what COM sees.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void IStdDataFormatEvents_UnFormatEventHandler([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::StdFormat.IStdDataValueDisp DataValue);

    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void IStdDataFormatEvents_FormatEventHandler([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::StdFormat.IStdDataValueDisp DataValue);

    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void IStdDataFormatEvents_ChangedEventHandler();

    /// <summary>
    /// Per-handler sink object handed to IConnectionPoint.Advise; the COM source calls its
    /// IStdDataFormatEvents methods. The provider fills exactly one delegate field per helper, so
    /// each helper forwards one event and ignores the other two.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None), global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class IStdDataFormatEvents_SinkHelper : IStdDataFormatEvents
    {
        /// <summary>
        /// Holds the Changed delegate; it is null unless this helper was created by add_Changed.
        /// </summary>
        public global::StdFormat.IStdDataFormatEvents_ChangedEventHandler m_ChangedDelegate;
        /// <summary>
        /// Cookie returned by Advise. The remove_ methods pass it to Unadvise to detach this exact
        /// helper, so it must stay unchanged after subscription.
        /// </summary>
        public int m_dwCookie;
        public global::StdFormat.IStdDataFormatEvents_FormatEventHandler m_FormatDelegate;
        public global::StdFormat.IStdDataFormatEvents_UnFormatEventHandler m_UnFormatDelegate;

        /// <summary>
        /// Internal, so only code in this assembly, such as the event provider, creates helpers.
        /// All fields start empty until the provider sets the cookie and one delegate.
        /// </summary>
        internal IStdDataFormatEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FormatDelegate = null;
            this.m_UnFormatDelegate = null;
            this.m_ChangedDelegate = null;
        }

        /// <summary>
        /// Each callback checks its delegate for null because an advised sink receives all three
        /// events. Only one delegate is set, and invoking a null delegate would throw.
        /// </summary>
        public void Changed()
        {
            if (null != this.m_ChangedDelegate)
            {
                this.m_ChangedDelegate();
            }
        }

        /// <summary>
        /// The value object is passed through as the same reference, so whatever the handler
        /// assigns via set_Value lands on the object the COM source supplied.
        /// </summary>
        public void Format(global::StdFormat.IStdDataValueDisp dataValue)
        {
            if (null != this.m_FormatDelegate)
            {
                this.m_FormatDelegate(dataValue);
            }
        }

        public void UnFormat(global::StdFormat.IStdDataValueDisp dataValue)
        {
            if (null != this.m_UnFormatDelegate)
            {
                this.m_UnFormatDelegate(dataValue);
            }
        }
    }

    internal sealed partial class IStdDataFormatEvents_EventProvider : global::StdFormat.IStdDataFormatEvents_Event, IDisposable
    {

        /// <summary>
        /// Set from the source object in the constructor; it is used only to look up the connection
        /// point in Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;
        /// <summary>
        /// Sink helpers currently advised, in subscription order. It is null before the first
        /// attach and again after the last detach. The remove_ methods check for null, and the add_
        /// methods rely on Init to rebuild it.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Connection point for the event interface. A null value doubles as the not-initialized
        /// flag that every add_ method tests.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint
            m_ConnectionPoint;

        /// <summary>
        /// Runs under the provider's lock, called from the add_ methods only when m_ConnectionPoint
        /// is null. It looks up the point and starts a fresh, empty helper list.
        /// </summary>
        private void Init()
        {
            #region IConnectionPoint Initialization
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint
                = null;
            // The Guid(byte[]) constructor needs exactly 16 bytes and stores the first three
            // fields little-endian. This array must not be reordered to read like a textual GUID.
            System.Guid tempGuid =
              new System.Guid(
                new byte[] { 0xD0, 0x3E, 0xF1, 0xC2, 0xB0, 0x91, 0xD0, 0x11, 0x94,
                0x84, 0x00, 0xA0, 0xC9, 0x11, 0x10, 0xED });
            // The out result becomes m_ConnectionPoint, which all later Advise and Unadvise calls
            // go through.
            this.m_ConnectionPointContainer.FindConnectionPoint
                (ref tempGuid, out tempConnectionPoint);
            this.m_ConnectionPoint = tempConnectionPoint;
            #endregion
            // Always a new list, so nothing carries over. By the time Init runs again, the last
            // remove_ call has already set the old list to null.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call creates its own helper and Advise. Adding the same delegate twice therefore
        /// yields two helpers, two cookies and two invocations per event.
        /// </summary>
        public void add_Format
            (global::StdFormat.IStdDataFormatEvents_FormatEventHandler handler)
        {
            //check the lock
            System.Threading.Monitor.Enter(this);
            // The try/finally pairs with Monitor.Enter on this, so the lock is released even if
            // Init or Advise throws. The same lock guards every add_ and remove_ method.
            try
            {
                //initialize the connection point
                if (null == this.m_ConnectionPoint)
                {
                    Init();
                }
                StdFormat.IStdDataFormatEvents_SinkHelper aSinkHelper =
                    new StdFormat.IStdDataFormatEvents_SinkHelper();
                int aCookie = 0;

                // If Advise throws, the helper is neither given a delegate nor stored, and the
                // finally block releases the lock.
                this.m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
                // Stored on the helper because remove_Format finds the helper by delegate but
                // unadvises it by this cookie.
                aSinkHelper.m_dwCookie = aCookie;
                aSinkHelper.m_FormatDelegate = handler;
                // Listing the helper keeps it reachable for removal; without this the cookie would
                // be lost and the subscription could not be undone.
                this.m_aEventSinkHelpers.Add(aSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one subscription: the first helper whose Format delegate equals the handler.
        /// Delegate equality compares target and method, so a new delegate built from the same
        /// method and instance also matches. Nothing happens when the list is null or no helper
        /// matches.
        /// </summary>
        public void remove_Format
            (global::StdFormat.IStdDataFormatEvents_FormatEventHandler
                         handler)
        {
            //check the lock to synchronize the access to sink helper collection
            System.Threading.Monitor.Enter(this);
            try
            {
                if (null != this.m_aEventSinkHelpers)
                {
                    int aSinkHelperIndex = 0;
                    // The count is captured before RemoveAt; the loop stays in range because it
                    // breaks right after a removal.
                    int aSinkCount =
                      this.m_aEventSinkHelpers.Count;
                    //search sink helpers collection for a needed one
                    for (; aSinkHelperIndex < aSinkCount; ++aSinkHelperIndex)
                    {
                        StdFormat.IStdDataFormatEvents_SinkHelper aSinkHelper
                            = (StdFormat.IStdDataFormatEvents_SinkHelper)
                              this.m_aEventSinkHelpers[aSinkHelperIndex];
                        //check if the delegate the same
                        if ((null != aSinkHelper.m_FormatDelegate)
                          && aSinkHelper.m_FormatDelegate.Equals(handler))
                        {
                            // Removing from the list before Unadvise keeps the helper out of the
                            // list even if Unadvise throws.
                            this.m_aEventSinkHelpers.RemoveAt
                                                (aSinkHelperIndex);
                            //call unadvise
                            this.m_ConnectionPoint.Unadvise
                                                (aSinkHelper.m_dwCookie);
                            // aSinkCount is the count before removal, so 1 means the list is now
                            // empty. With one helper, removing it releases the connection point;
                            // with three, two remain and the point is kept.
                            if (1 >= aSinkCount)
                            {
                                //clean collections if list is empty
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                                        (this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                // Both fields return to null, so the next add_ call runs Init and
                                // looks up a fresh connection point.
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stops after one match, so a handler added twice needs two remove
                            // calls.
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same pattern as add_Format, but the helper carries the UnFormat delegate; the Format and
        /// Changed callbacks on it do nothing.
        /// </summary>
        public void add_UnFormat
            (global::StdFormat.IStdDataFormatEvents_UnFormatEventHandler handler)
        {
            //check the lock
            System.Threading.Monitor.Enter(this);
            try
            {
                //initialize the connection point
                if (null == this.m_ConnectionPoint)
                {
                    Init();
                }
                StdFormat.IStdDataFormatEvents_SinkHelper aSinkHelper =
                    new StdFormat.IStdDataFormatEvents_SinkHelper();
                int aCookie = 0;

                this.m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
                aSinkHelper.m_dwCookie = aCookie;
                aSinkHelper.m_UnFormatDelegate = handler;
                this.m_aEventSinkHelpers.Add(aSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches only on m_UnFormatDelegate, so helpers created for the other two events are
        /// never removed here.
        /// </summary>
        public void remove_UnFormat
            (global::StdFormat.IStdDataFormatEvents_UnFormatEventHandler
                         handler)
        {
            //check the lock to synchronize the access to sink helper collection
            System.Threading.Monitor.Enter(this);
            try
            {
                if (null != this.m_aEventSinkHelpers)
                {
                    int aSinkHelperIndex = 0;
                    int aSinkCount =
                      this.m_aEventSinkHelpers.Count;
                    //search sink helpers collection for a needed one
                    for (; aSinkHelperIndex < aSinkCount; ++aSinkHelperIndex)
                    {
                        StdFormat.IStdDataFormatEvents_SinkHelper aSinkHelper
                            = (StdFormat.IStdDataFormatEvents_SinkHelper)
                              this.m_aEventSinkHelpers[aSinkHelperIndex];
                        //check if the delegate the same
                        if ((null != aSinkHelper.m_UnFormatDelegate)
                          && aSinkHelper.m_UnFormatDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt
                                                (aSinkHelperIndex);
                            //call unadvise
                            this.m_ConnectionPoint.Unadvise
                                                (aSinkHelper.m_dwCookie);
                            // The list holds helpers for all three events together, so the
                            // connection point survives while any Format or Changed subscription
                            // remains.
                            if (1 >= aSinkCount)
                            {
                                //clean collections if list is empty
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                                        (this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Changed takes no arguments, so the helper's Changed callback only invokes this delegate.
        /// </summary>
        public void add_Changed
            (global::StdFormat.IStdDataFormatEvents_ChangedEventHandler handler)
        {
            //check the lock
            System.Threading.Monitor.Enter(this);
            try
            {
                //initialize the connection point
                if (null == this.m_ConnectionPoint)
                {
                    Init();
                }
                StdFormat.IStdDataFormatEvents_SinkHelper aSinkHelper =
                    new StdFormat.IStdDataFormatEvents_SinkHelper();
                int aCookie = 0;

                this.m_ConnectionPoint.Advise(aSinkHelper, out aCookie);
                aSinkHelper.m_dwCookie = aCookie;
                aSinkHelper.m_ChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(aSinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same search as remove_Format, but comparing m_ChangedDelegate. An unknown handler or an
        /// already cleared list leaves everything unchanged.
        /// </summary>
        public void remove_Changed
            (global::StdFormat.IStdDataFormatEvents_ChangedEventHandler handler)
        {
            //check the lock to synchronize the access to sink helper collection
            System.Threading.Monitor.Enter(this);
            try
            {
                if (null != this.m_aEventSinkHelpers)
                {
                    int aSinkHelperIndex = 0;
                    int aSinkCount =
                      this.m_aEventSinkHelpers.Count;
                    //search sink helpers collection for a needed one
                    for (; aSinkHelperIndex < aSinkCount; ++aSinkHelperIndex)
                    {
                        StdFormat.IStdDataFormatEvents_SinkHelper aSinkHelper
                            = (StdFormat.IStdDataFormatEvents_SinkHelper)
                              this.m_aEventSinkHelpers[aSinkHelperIndex];
                        //check if the delegate the same
                        if ((null != aSinkHelper.m_ChangedDelegate)
                          && aSinkHelper.m_ChangedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt
                                                (aSinkHelperIndex);
                            //call unadvise
                            this.m_ConnectionPoint.Unadvise
                                                (aSinkHelper.m_dwCookie);
                            if (1 >= aSinkCount)
                            {
                                //clean collections if list is empty
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                                        (this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Takes the COM source object; the cast throws InvalidCastException if the object has no
        /// IConnectionPointContainer. No connection is made here; that waits for the first add_
        /// call.
        /// </summary>
        public IStdDataFormatEvents_EventProvider(object source)
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)source;
        }



        /// <summary>
        /// Invokes Finalize on this instance through reflection, then suppresses finalization so
        /// the garbage collector does not run it again later.
        /// </summary>
        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Collection interface; GetEnumerator lets foreach walk the COM collection.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("99FF4676-FFC3-11D0-BD02-00C04FC2FB86"), global::System.Runtime.InteropServices.ComImport, global::System.Runtime.InteropServices.TypeLibType((short)0x10d0)]
    public interface IStdDataFormatsDisp : IDataFormatsDisp, System.Collections.IEnumerable
    {
        /// <summary>
        /// -4 is the standard enumeration dispatch ID. The custom marshaler wraps the returned
        /// IEnumVARIANT as a .NET IEnumerator.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(-4)]
        [global::System.Runtime.InteropServices.TypeLibFunc((short)0x40)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// Field crosses as a VARIANT, so any value the COM side accepts may be passed; the BSTR
        /// result arrives as a string.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(5)]
        [global::System.Runtime.InteropServices.TypeLibFunc((short)0x40)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string _ItemField([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Field);
        /// <summary>
        /// Index is Optional. When a C# caller omits it, Type.Missing is passed and reaches COM as
        /// an absent argument.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(2)]
        void Add([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface), global::System.Runtime.InteropServices.ComAliasName("StdFormat.DataFormat")] global::StdFormat.DataFormat pFormat, [global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
        /// <summary>
        /// Index is a VARIANT, as in Add.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(3)]
        void Remove([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
        [global::System.Runtime.InteropServices.DispId(4)]
        void Clear();
    }

    /// <summary>
    /// Creatable collection class. Its extern members have no body; the runtime routes each call to
    /// the COM object. It adds get_Count under dispatch ID 1 to the interface members.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("D606EEC9-8368-4F10-88DB-BF5563EC36F6"), global::System.Runtime.InteropServices.ClassInterface((short)0), global::System.Runtime.InteropServices.TypeLibType((short)0x12), global::System.Runtime.InteropServices.ComImport]
    public class StdDataFormats2Class : IStdDataFormatsDisp, StdDataFormats2, System.Collections.IEnumerable
    {
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [global::System.Runtime.InteropServices.TypeLibFunc((short)0x40), global::System.Runtime.InteropServices.DispId(-4)]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        [global::System.Runtime.InteropServices.TypeLibFunc((short)0x40), global::System.Runtime.InteropServices.DispId(5)]
        public virtual extern string _ItemField([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Field);
        [global::System.Runtime.InteropServices.DispId(2)]
        public virtual extern void Add([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface), global::System.Runtime.InteropServices.ComAliasName("StdFormat.DataFormat")] global::StdFormat.DataFormat pFormat, [global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
        [global::System.Runtime.InteropServices.DispId(3)]
        public virtual extern void Remove([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
        [global::System.Runtime.InteropServices.DispId(4)]
        public virtual extern void Clear();
        /// <summary>
        /// Count is read through this method rather than a property.
        /// </summary>
        [DispId(1)]
        public virtual extern int get_Count();
    }

    /// <summary>
    /// Same members and dispatch IDs as StdDataFormats2Class under its own class GUID, so either
    /// can be used through IStdDataFormatsDisp.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("99FF4677-FFC3-11D0-BD02-00C04FC2FB86"), global::System.Runtime.InteropServices.ClassInterface((short)0), global::System.Runtime.InteropServices.TypeLibType((short)2), global::System.Runtime.InteropServices.ComImport]
    public class StdDataFormatsClass : IStdDataFormatsDisp, StdDataFormats, System.Collections.IEnumerable
    {
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [global::System.Runtime.InteropServices.TypeLibFunc((short)0x40), global::System.Runtime.InteropServices.DispId(-4)]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        [global::System.Runtime.InteropServices.TypeLibFunc((short)0x40), global::System.Runtime.InteropServices.DispId(5)]
        public virtual extern string _ItemField([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Field);
        [global::System.Runtime.InteropServices.DispId(2)]
        public virtual extern void Add([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface), global::System.Runtime.InteropServices.ComAliasName("StdFormat.DataFormat")] global::StdFormat.DataFormat pFormat, [global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
        [global::System.Runtime.InteropServices.DispId(3)]
        public virtual extern void Remove([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);
        [global::System.Runtime.InteropServices.DispId(4)]
        public virtual extern void Clear();
        [DispId(1)]
        public virtual extern int get_Count();
    }

    /// <summary>
    /// Dispatch IDs: Format 1, Type 2, TrueValue 3, FalseValue 4, NullValue 5, FirstDayOfWeek 6,
    /// FirstWeekOfYear 7. The ComSourceInterfaces string lists the event interface as a
    /// null-separated list ending in a double null.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("6D835690-900B-11D0-9484-00A0C91110ED"), global::System.Runtime.InteropServices.ClassInterface((short)0), global::System.Runtime.InteropServices.ComSourceInterfaces("StdFormat.IStdDataFormatEvents\0\0"), global::System.Runtime.InteropServices.ComImport, global::System.Runtime.InteropServices.TypeLibType((short)2)]
    public class StdDataFormatClass : IStdDataFormatDisp, StdDataFormat, global::StdFormat.IStdDataFormatEvents_Event
    {
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.InteropServices.DispId(3)]
        public virtual extern object get_TrueValue();
        [global::System.Runtime.InteropServices.DispId(3)]
        public virtual extern void set_TrueValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.InteropServices.DispId(4)]
        public virtual extern object get_FalseValue();
        [global::System.Runtime.InteropServices.DispId(4)]
        public virtual extern void set_FalseValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.InteropServices.DispId(5)]
        public virtual extern object get_NullValue();
        [global::System.Runtime.InteropServices.DispId(5)]
        public virtual extern void set_NullValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        /// <summary>
        /// The format string travels as a BSTR; its getter and setter share dispatch ID 1.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_Format();
        [DispId(1)]
        public virtual extern void set_Format([In, MarshalAs(UnmanagedType.BStr)] string pbstr);
        /// <summary>
        /// Type, FirstDayOfWeek and FirstWeekOfYear cross as integer values, which is why their
        /// enums' member order must stay fixed.
        /// </summary>
        [DispId(2)]
        public virtual extern FormatType get_Type();
        [DispId(2)]
        public virtual extern void set_Type([In] FormatType pType);
        [DispId(6)]
        public virtual extern FirstDayOfWeek get_FirstDayOfWeek();
        [DispId(6)]
        public virtual extern void set_FirstDayOfWeek([In] FirstDayOfWeek pDay);
        [DispId(7)]
        public virtual extern FirstWeekOfYear get_FirstWeekOfYear();
        [DispId(7)]
        public virtual extern void set_FirstWeekOfYear([In] FirstWeekOfYear pWeek);
        /// <summary>
        /// These three events use the same delegates that IStdDataFormatEvents_EventProvider's add_
        /// and remove_ methods handle.
        /// </summary>
        public virtual extern event IStdDataFormatEvents_FormatEventHandler Format;
        public virtual extern event IStdDataFormatEvents_UnFormatEventHandler UnFormat;
        public virtual extern event IStdDataFormatEvents_ChangedEventHandler Changed;
    }

    /// <summary>
    /// Same layout, dispatch IDs and events as StdDataFormatClass under a different class GUID;
    /// both declarations must change together.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("7E96FC67-468E-4E70-B246-D42078DD2361"), global::System.Runtime.InteropServices.ClassInterface((short)0), global::System.Runtime.InteropServices.ComSourceInterfaces("StdFormat.IStdDataFormatEvents\0\0"), global::System.Runtime.InteropServices.ComImport, global::System.Runtime.InteropServices.TypeLibType((short)0x12)]
    public class StdDataFormat2Class : IStdDataFormatDisp, StdDataFormat2, global::StdFormat.IStdDataFormatEvents_Event
    {
        [global::System.Runtime.InteropServices.DispId(3)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object get_TrueValue();
        [global::System.Runtime.InteropServices.DispId(3)]
        public virtual extern void set_TrueValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.InteropServices.DispId(4)]
        public virtual extern object get_FalseValue();
        [global::System.Runtime.InteropServices.DispId(4)]
        public virtual extern void set_FalseValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [global::System.Runtime.InteropServices.DispId(5)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object get_NullValue();
        [global::System.Runtime.InteropServices.DispId(5)]
        public virtual extern void set_NullValue([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_Format();
        [DispId(1)]
        public virtual extern void set_Format([In, MarshalAs(UnmanagedType.BStr)] string pbstr);
        [DispId(2)]
        public virtual extern FormatType get_Type();
        [DispId(2)]
        public virtual extern void set_Type([In] FormatType pType);
        [DispId(6)]
        public virtual extern FirstDayOfWeek get_FirstDayOfWeek();
        [DispId(6)]
        public virtual extern void set_FirstDayOfWeek([In] FirstDayOfWeek pDay);
        [DispId(7)]
        public virtual extern FirstWeekOfYear get_FirstWeekOfYear();
        [DispId(7)]
        public virtual extern void set_FirstWeekOfYear([In] FirstWeekOfYear pWeek);
        public virtual extern event IStdDataFormatEvents_FormatEventHandler Format;
        public virtual extern event IStdDataFormatEvents_UnFormatEventHandler UnFormat;
        public virtual extern event IStdDataFormatEvents_ChangedEventHandler Changed;
    }

    /// <summary>
    /// Class for the value object handed to event handlers. Value, under dispatch ID 0, is its only
    /// member and its default one.
    /// </summary>
    [global::System.Runtime.InteropServices.Guid("1EAC2F2A-251F-4BA8-8617-99A8DD715453"), global::System.Reflection.DefaultMember("Value"), global::System.Runtime.InteropServices.ClassInterface((short)0), global::System.Runtime.InteropServices.ComImport, global::System.Runtime.InteropServices.TypeLibType((short)0x10)]
    public class StdDataValue2Class : IStdDataValueDisp, StdDataValue2
    {
        /// <summary>
        /// set_Value takes the VARIANT by ref, so C# callers must pass a variable rather than a
        /// literal.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(0)]
        public virtual extern void set_Value([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pvar);
        [global::System.Runtime.InteropServices.DispId(0)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        public virtual extern object get_Value();
    }
}
