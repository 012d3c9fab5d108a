/*
 * Declares local COM interface definitions for Excel's Border, Borders, Window and Workbooks
 * types, plus the XlBordersIndex enumeration. TypeIdentifier marks each one as equivalent to the
 * Excel interop type with the same GUID or identifier. Objects that Excel returns at run time can
 * therefore be used through these declarations without referencing the interop assembly. Each call
 * is routed to Excel by the DispId on its member.
 */
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    [ComImport]
    [Guid("00020854-0000-0000-C000-000000000046"), InterfaceType((short)2)]
    [TypeIdentifier]
    public interface Border
    {
        [DispId(0x77)]
        object LineStyle
        {
            [DispId(0x77), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [DispId(0x77), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [param: In, MarshalAs(UnmanagedType.Struct)]
            set;
        }
    }

    [Guid("00020855-0000-0000-C000-000000000046"), ComImport, InterfaceType((short)2)]
    [TypeIdentifier]
    public interface Borders : IEnumerable
    {
        /// <summary>
        /// Indexing Borders with an XlBordersIndex value returns the Border for that edge, inside
        /// line or diagonal.
        /// </summary>
        [DispId(170)]
        Border this[[In] XlBordersIndex Index]
        {
            [DispId(170), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
    }

    /// <summary>
    /// The scope GUID and full type name in TypeIdentifier tie this enum to Excel's XlBordersIndex.
    /// The numeric values are passed to Excel as they stand, so they must not be renumbered.
    /// </summary>
    [TypeIdentifier("00020813-0000-0000-c000-000000000046", "Microsoft.Office.Interop.Excel.XlBordersIndex")]
    public enum XlBordersIndex
    {
        xlInsideHorizontal = 12,
        xlInsideVertical = 11,
        xlDiagonalDown = 5,
        xlDiagonalUp = 6,
        xlEdgeBottom = 9,
        xlEdgeLeft = 7,
        xlEdgeRight = 10,
        xlEdgeTop = 8,
    }

    [Guid("00020893-0000-0000-C000-000000000046"), InterfaceType((short)2), ComImport]
    [TypeIdentifier]
    public interface Window
    {
        [DispId(0x130), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Activate();
    }

    [DefaultMember("_Default"), ComImport, Guid("000208DB-0000-0000-C000-000000000046")]
    [TypeIdentifier]
    public interface Workbooks : IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall), LCIDConversion(1), DispId(0xb5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Workbook Add([In, Optional, MarshalAs(UnmanagedType.Struct)] object Template);
        [DispId(0x76)]
        int Count
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x76)]
            get;
        }
    }
}
