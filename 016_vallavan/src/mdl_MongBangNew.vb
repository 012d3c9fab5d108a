' Holds module-level state shared across the program. SYS_LIST_CC and SYS_LIST_MB are Nothing
' until assigned elsewhere, while both New lists start empty.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Module mdl_MongBangNew
    'Bang toa do va luu tru
    Public SYS_LIST_CC As List(Of TrucHelper.CoCot)
    Public SYS_LIST_MB As List(Of TrucHelper.MongBangNew)
    Public MBNew As New cls_SYS_MongBangNew_info()

    Public NewSYS_LIST_MB As New List(Of TrucHelper.MongBangNew)
    Public NewSYS_LIST_CC As New List(Of TrucHelper.CoCot)


End Module
