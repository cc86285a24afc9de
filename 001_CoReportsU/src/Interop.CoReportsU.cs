/*
 * Declares the managed view of a COM report-drawing component, so .NET code can open forms, reach
 * their layers and objects, and drive document, printer and option output. Every member is extern
 * and every interface is IDispatch-based, so the runtime sends each call through IDispatch::Invoke
 * using the DispId on that member. Each ICr... interface describes the members. The Cr...
 * interface of the same stem links to a Cr...Class through CoClass, and that class repeats the
 * members under the same DispIds. OpenForm returns a CrForm, whose CrLayers and CrObjects
 * collections yield single CrLayer and CrObject items by index or by enumeration. No fields are
 * declared, so all state lives in the COM objects.
 */
namespace CoReportsU
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Runtime-callable class for a layer. The Guid is the class identifier the runtime uses to
    /// create or match the COM object, so changing it breaks activation. ClassInterfaceType.None
    /// stops the runtime from generating a class interface, so members are reached through ICrLayer
    /// or CrLayer. Its DispIds (13, 14, 15, 1, 7) must stay equal to those in ICrLayer, since a
    /// call through either type ends in the same Invoke on the same object.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("99B267F7-AFA0-424E-A7A6-367903D0205D")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class CrLayerClass : ICrLayer, CrLayer
    {
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(13)]
        public virtual extern void MoveTop();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(14)]
        public virtual extern void MoveBottom();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(15)]
        public virtual extern void ShiftPosition(int X, int Y, int Flags);
        /// <summary>
        /// One DispId serves both accessors: reading sends a property-get Invoke and assigning
        /// sends a property-put Invoke with the new string.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        public virtual extern string Name { get; set; }
        [System.Runtime.InteropServices.DispId(7)]
        public virtual extern bool VisibleAtPrint { get; set; }
    }

    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.Guid("6F277EC1-46FD-4BA1-95F0-B2996AD25AC7")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class CrLayersClass : ICrLayers, CrLayers, System.Collections.IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard id for a collection's enumerator. The custom marshaler wraps
        /// the IEnumVARIANT the server returns into an IEnumerator, which lets foreach walk the
        /// collection; each item arrives as object and needs a cast to CrLayer.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// Only a getter is declared, so the item count can be read but not set from .NET.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        public virtual extern int Count { get; }
        /// <summary>
        /// DispId 0 is the default member, which makes this the indexer. Index is object, so it
        /// goes to the server as a VARIANT; whether it takes a position, a name or both, and where
        /// positions start, is decided by the server.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        public virtual extern CrLayer this[object Index] { [return: MarshalAs(UnmanagedType.Interface)] get; }
    }

    /// <summary>
    /// Runtime-callable class for a single form object. Its DispIds must match ICrObject one for
    /// one, e.g. MoveTop is 82 and MoveBottom is 83 in both.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("A2E553E7-4FD5-4E66-B652-86F2140309BC")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class CrObjectClass : ICrObject, CrObject
    {
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(82)]
        public virtual extern void MoveTop();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(83)]
        public virtual extern void MoveBottom();
        /// <summary>
        /// C# cannot declare a named property with parameters, so ListText is split into get_ and
        /// set_ methods that share DispId 85; SpecialName marks them as accessors. For example,
        /// set_ListText(2, 3, "abc") followed by get_ListText(2, 3) addresses the same cell, with
        /// Column always passed before Row.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(85)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_ListText(int Column, int Row);
        /// <summary>
        /// The third argument, p2, carries the new value and is sent as the property-put value of
        /// DispId 85.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(85)]
        public virtual extern void set_ListText(int Column, int Row, [MarshalAs(UnmanagedType.BStr)] string p2);
        /// <summary>
        /// Only a getter exists for DispId 89. The returned CrListCell declares no members here, so
        /// the result can only be passed on or used through late binding.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(89)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CrListCell get_CrListCell(int Column, int Row);
        [System.Runtime.InteropServices.DispId(6)]
        public virtual extern string Text { get; set; }
        [System.Runtime.InteropServices.DispId(10)]
        public virtual extern bool Visible { get; set; }
    }

    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("5E90D0A5-2CB9-41BB-9AF1-801496632A98")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class CrObjectsClass : ICrObjects, CrObjects, System.Collections.IEnumerable
    {
        /// <summary>
        /// Works like the layer collection's enumerator: DispId -4 plus the enumerator marshaler
        /// gives foreach support, yielding items to be cast to CrObject.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        [System.Runtime.InteropServices.DispId(1)]
        public virtual extern int Count { get; }
        /// <summary>
        /// Default member with a VARIANT index, as in CrLayersClass, but it returns CrObject items.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        public virtual extern CrObject this[object Index] { [return: MarshalAs(UnmanagedType.Interface)] get; }
    }

    /// <summary>
    /// AddChild, RemoveChild and RemoveAllChild use DispIds 32 to 34 here but 18 to 20 in
    /// CrQRClass. Because DispIds are per interface, the two classes cannot share one interface
    /// declaration even though their member names match.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.Guid("7E4889C6-356C-4643-B0C6-E6C6119F689E")]
    public class CrPdf417Class : ICrPdf417, CrPdf417
    {
        /// <summary>
        /// The child is named by a string sent as a BSTR; what the name must refer to is decided by
        /// the server.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(32)]
        public virtual extern void AddChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(33)]
        public virtual extern void RemoveChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(34)]
        public virtual extern void RemoveAllChild();
    }

    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("0D65F174-5B20-449F-97D3-871B13DE3BC7")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class CrQRClass : ICrQR, CrQR
    {
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(18)]
        public virtual extern void AddChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(19)]
        public virtual extern void RemoveChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(20)]
        public virtual extern void RemoveAllChild();
    }

    /// <summary>
    /// Hidden, dispatch-only interface that carries the document, printer and option calls. It has
    /// no CoClass link, so it is reached by casting an object the server already handed out.
    /// FHidden only hides it from type browsers and does not block calls from .NET.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("91AEC906-7269-42C6-99FE-CFA1937D627A")]
    public interface ICoReportsDraw
    {
        /// <summary>
        /// Takes a form file name as a BSTR and returns the form as a CrForm interface pointer.
        /// CrDraw.OpenForm uses the same DispId 14.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CrForm OpenForm([MarshalAs(UnmanagedType.BStr)] string FormFileName);
        /// <summary>
        /// Start, End and Abort form a set, and EndDocument and AbortDocument take no arguments.
        /// The document begun here is therefore held by the COM object between calls, and no order
        /// is enforced on the .NET side.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(15)]
        int StartDocument([MarshalAs(UnmanagedType.BStr)] string DocumentFileName, [MarshalAs(UnmanagedType.BStr)] string DocumentName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(16)]
        int EndDocument();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(17)]
        int AbortDocument();
        /// <summary>
        /// Unlike the Start/End set, this call names its document file directly and returns a
        /// status code.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(18)]
        int PrintDocument([MarshalAs(UnmanagedType.BStr)] string DocumentFileName);
        /// <summary>
        /// Opens a printer job by printer name and document name. EndPrinter and AbortPrinter take
        /// no arguments, so they act on whatever job the COM object holds from this call.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(19)]
        int StartPrinter([MarshalAs(UnmanagedType.BStr)] string PrinterName, [MarshalAs(UnmanagedType.BStr)] string DocumentName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(20)]
        int EndPrinter();
        /// <summary>
        /// The handle travels as a 32-bit int value.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(21)]
        int SetOutputDC(int hDC);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(22)]
        int AbortPrinter();
        /// <summary>
        /// CrDraw.Initialize uses the same DispId 23, so both declarations reach the same id on
        /// whichever object they wrap.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(23)]
        int Initialize();
        /// <summary>
        /// Hidden pair with CloseDocumentNotDraw at DispIds 28 and 29. The close call takes no file
        /// name and relies on the document the open call left with the server.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(28)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        int OpenDocumentNotDraw([MarshalAs(UnmanagedType.BStr)] string DocumentFileName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.InteropServices.DispId(29)]
        int CloseDocumentNotDraw();
        /// <summary>
        /// DispIds need not be contiguous: 31 is skipped between this and ShowPrinterSetup. Each
        /// value only has to match what the server's Invoke expects.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(30)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        int ShowPrintDialogInternal([MarshalAs(UnmanagedType.BStr)] string PrinterName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(32)]
        int ShowPrinterSetup([MarshalAs(UnmanagedType.BStr)] string PrinterName);
        /// <summary>
        /// OptionID is passed as a plain int. EndOption and AbortOption take nothing, so they act
        /// on the option run this call started.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(33)]
        int StartOption(int OptionID, [MarshalAs(UnmanagedType.BStr)] string FileName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(34)]
        int EndOption();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(35)]
        int AbortOption();
        /// <summary>
        /// DispId -552 is the standard OLE id for showing an About box.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(-552)]
        void AboutBox();
        /// <summary>
        /// CrServiceObj is marshaled as IDispatch, so the argument must be an object the runtime
        /// can expose through IDispatch. Level goes across as a plain int.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(37)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        void Logging(int Level, [MarshalAs(UnmanagedType.IDispatch)] object CrServiceObj);
        /// <summary>
        /// All four arguments are forwarded as they are: two strings as BSTRs and the two int
        /// settings unchanged. The int result comes from the server.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(42)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        int FindDocumentText([MarshalAs(UnmanagedType.BStr)] string DocumentFileName, [MarshalAs(UnmanagedType.BStr)] string SerchText, int FindChar, int FindWord);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(43)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        int PasswordAdditionCheck([MarshalAs(UnmanagedType.BStr)] string DocumentFileName);
        /// <summary>
        /// Both strings go to the server as BSTRs, and the outcome comes back only as the int
        /// result.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(44)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        int PasswordCheck([MarshalAs(UnmanagedType.BStr)] string DocumentFileName, [MarshalAs(UnmanagedType.BStr)] string Password);
        /// <summary>
        /// Returns a BSTR produced by the server from the given string.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.InteropServices.DispId(45)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string PasswordEncode([MarshalAs(UnmanagedType.BStr)] string Password);
        /// <summary>
        /// Width, Height and Scale are plain ints whose units the server defines; the int result is
        /// its status.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.InteropServices.DispId(47)]
        int SaveThumbnail([MarshalAs(UnmanagedType.BStr)] string DocumentFileName, [MarshalAs(UnmanagedType.BStr)] string ThumbnailFileName, int Width, int Height, int Scale);
        /// <summary>
        /// Indexed property split into get_ and set_ methods that share DispId 48.
        /// UnmanagedType.Struct makes the value a VARIANT, so any VARIANT-compatible type such as
        /// int, string or bool can be read back or written.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(48)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_OptionValueTiff(int Index);
        /// <summary>
        /// p1 is the value for the property-put. For example, set_OptionValueTiff(0, true) sends
        /// Index 0 and a VARIANT holding a boolean.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.InteropServices.DispId(48)]
        void set_OptionValueTiff(int Index, [MarshalAs(UnmanagedType.Struct)] object p1);
        /// <summary>
        /// Takes a path and a name as separate BSTRs; how they combine is up to the server.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.InteropServices.DispId(50)]
        int PrintAllDocument([MarshalAs(UnmanagedType.BStr)] string DocumentPath, [MarshalAs(UnmanagedType.BStr)] string DocumentName);
    }

    /// <summary>
    /// Dispatch interface for a layer. Calls are bound by DispId through Invoke, so member order
    /// here does not matter, unlike vtable interfaces.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("16A1A7F6-B5E7-49DA-A103-CC334826F451")]
    public interface ICrLayer
    {
        [System.Runtime.InteropServices.DispId(1)]
        string Name { get; set; }
        [System.Runtime.InteropServices.DispId(7)]
        bool VisibleAtPrint { get; set; }
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(13)]
        void MoveTop();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(14)]
        void MoveBottom();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(15)]
        void ShiftPosition(int X, int Y, int Flags);
    }

    /// <summary>
    /// The CoClass attribute lets C# code write new CrLayer(), which creates a CrLayerClass, i.e.
    /// the COM class named by its Guid.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.CoClass(typeof(CrLayerClass))]
    [System.Runtime.InteropServices.Guid("75D067A8-1599-4C48-82DA-31CB1C4D476B")]
    public interface CrLayer : ICrLayer
    {
    }

    /// <summary>
    /// Inheriting IEnumerable supplies GetEnumerator, which CrLayersClass binds to DispId -4.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("E6B224FE-4FA3-4181-B05C-67E67D3A33E7")]
    public interface ICrLayers : System.Collections.IEnumerable
    {
        [System.Runtime.InteropServices.DispId(1)]
        int Count { get; }
        [System.Runtime.InteropServices.DispId(0)]
        CrLayer this[object Index] { [return: MarshalAs(UnmanagedType.Interface)] get; }
    }

    /// <summary>
    /// CoClass link that lets new CrLayers() create a CrLayersClass.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.CoClass(typeof(CrLayersClass))]
    [System.Runtime.InteropServices.Guid("699C5995-2297-44C7-B1B6-53C294B2199A")]
    public interface CrLayers : ICrLayers
    {
    }

    /// <summary>
    /// Text and Visible are plain properties, while ListText and CrListCell appear as get_/set_
    /// methods because they take Column and Row arguments.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("B9E23DCD-6625-46A2-AE0A-8CCD740D1F69")]
    public interface ICrObject
    {
        [System.Runtime.InteropServices.DispId(6)]
        string Text { get; set; }
        [System.Runtime.InteropServices.DispId(10)]
        bool Visible { get; set; }
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(82)]
        void MoveTop();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(83)]
        void MoveBottom();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(85)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_ListText(int Column, int Row);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(85)]
        void set_ListText(int Column, int Row, [MarshalAs(UnmanagedType.BStr)] string p2);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(89)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CrListCell get_CrListCell(int Column, int Row);
    }

    /// <summary>
    /// CoClass link that lets new CrObject() create a CrObjectClass.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.CoClass(typeof(CrObjectClass))]
    [System.Runtime.InteropServices.Guid("0F413BCF-F275-4B9C-9D84-7888367B4A2A")]
    public interface CrObject : ICrObject
    {
    }

    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("DE88B495-9004-4170-98AE-F36F11029BC3")]
    public interface ICrObjects : System.Collections.IEnumerable
    {
        [System.Runtime.InteropServices.DispId(1)]
        int Count { get; }
        [System.Runtime.InteropServices.DispId(0)]
        CrObject this[object Index] { [return: MarshalAs(UnmanagedType.Interface)] get; }
    }

    /// <summary>
    /// CoClass link that lets new CrObjects() create a CrObjectsClass.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.CoClass(typeof(CrObjectsClass))]
    [System.Runtime.InteropServices.Guid("2510ABC5-BA45-46EF-87F1-81395D2CD4F9")]
    public interface CrObjects : ICrObjects
    {
    }

    /// <summary>
    /// Declares no members and no CoClass. In this code it is reached only as the result of
    /// get_CrListCell.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("81247D93-7245-4F91-88F9-7F5E59892D17")]
    public interface CrListCell
    {
    }

    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("E9F294DF-5E24-4B10-80E7-58AED05F1400")]
    public interface ICrPdf417
    {
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(32)]
        void AddChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(33)]
        void RemoveChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(34)]
        void RemoveAllChild();
    }

    /// <summary>
    /// CoClass link that lets new CrPdf417() create a CrPdf417Class.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.CoClass(typeof(CrPdf417Class))]
    [System.Runtime.InteropServices.Guid("A364E83A-A531-4B39-A02A-F179745E46E8")]
    public interface CrPdf417 : ICrPdf417
    {
    }

    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("734DC78E-09AD-48BE-8147-31D59325A682")]
    public interface ICrQR
    {
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(18)]
        void AddChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(19)]
        void RemoveChild([MarshalAs(UnmanagedType.BStr)] string szChildName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(20)]
        void RemoveAllChild();
    }

    /// <summary>
    /// CoClass link that lets new CrQR() create a CrQRClass.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.CoClass(typeof(CrQRClass))]
    [System.Runtime.InteropServices.Guid("B1A5EE67-E697-4487-A6C1-03A41CBB0A41")]
    public interface CrQR : ICrQR
    {
    }

    /// <summary>
    /// Has no CoClass, so it is obtained from OpenForm on ICoReportsDraw or CrDraw. The collections
    /// and the active layer are read through it.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("14A46858-0036-4285-A5B0-FD7DBE77E278")]
    public interface CrForm
    {
        [System.Runtime.InteropServices.DispId(2)]
        CrLayers CrLayers { [return: MarshalAs(UnmanagedType.Interface)] get; }
        [System.Runtime.InteropServices.DispId(3)]
        CrObjects CrObjects { [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// The setter sends an interface pointer as the property-put value. Which layers the server
        /// accepts as active is decided by the server.
        /// </summary>
        [System.Runtime.InteropServices.DispId(4)]
        CrLayer ActiveLayer { [return: MarshalAs(UnmanagedType.Interface)] get; [param: MarshalAs(UnmanagedType.Interface)] set; }
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(10)]
        void ClearAllFields();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(11)]
        int PrintOut();
        /// <summary>
        /// The runtime-callable wrapper keeps its COM reference until it is collected or released
        /// with Marshal.ReleaseComObject; what calls on the form do after Close depends on the
        /// server.
        /// </summary>
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(12)]
        void Close();
    }

    /// <summary>
    /// Only Count is declared. It is reached through CrDraw.CrPrinters.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("157A7961-2FA3-40B9-B712-6C0521A321B5")]
    public interface CrPrinters
    {
        [System.Runtime.InteropServices.DispId(1)]
        int Count { get; }
    }

    /// <summary>
    /// Shares OpenForm (14), StartPrinter (19), EndPrinter (20) and Initialize (23) with
    /// ICoReportsDraw under the same DispIds. It also adds CrPrinters, Unit and Output.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.Guid("15BFB79A-748E-41AA-9D0E-C9276A39A005")]
    public interface CrDraw
    {
        [System.Runtime.InteropServices.DispId(1)]
        CrPrinters CrPrinters { [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>
        /// Unit is read and written as an int, while Output below has only a getter.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2)]
        int Unit { get; set; }
        [System.Runtime.InteropServices.DispId(3)]
        int Output { get; }
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CrForm OpenForm([MarshalAs(UnmanagedType.BStr)] string FormFileName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(19)]
        int StartPrinter([MarshalAs(UnmanagedType.BStr)] string PrinterName, [MarshalAs(UnmanagedType.BStr)] string DocumentName);
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(20)]
        int EndPrinter();
        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(23)]
        int Initialize();
    }
}
