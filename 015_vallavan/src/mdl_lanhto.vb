' Holds the shared lintel state and reads lintel data back from drawing curves. The module keeps
' one sys_LanhTo settings object, a fixed statistics array with its counter, and the
' registered-application names used for XData. AddRegAppTableRecordLT must register a name before
' XData can be attached under it. LanhTo_info reads a curve's XData under APP_XDATA_LTOV into its
' fields, and ToLanhto turns them into a LanhTo whose KL_LANHTO has already run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.Runtime

Module mdl_lanhto
    Public sys_LanhTo As New sys_LanhTo_info
    ''' <summary>
    ''' Bound 1000 gives 1001 slots, indexes 0 to 1000; Thong_Ke_Num_lt is stored as a Decimal.
    ''' </summary>
    Public Thong_Ke_List_LT(1000) As THONG_KE_LANHTO
    Public Thong_Ke_Num_lt As Decimal
    Structure THONG_KE_LANHTO
        Dim Soluong_lt As Decimal
        Dim Llto As Decimal
        Dim RongCua As Decimal
        Dim NgamTuong As Decimal
        Dim B1 As Decimal
        Dim B2 As Decimal
        Dim H1 As Decimal
        Dim H2 As Decimal
        Dim CDo As Decimal
        Dim SL1 As Decimal
        Dim Fi1 As Decimal
        Dim Fi2 As Decimal
        Dim A2 As Decimal
        Dim Fi3 As Decimal
        Dim A3 As Decimal
        Dim Fi4 As Decimal
        Dim A4 As Decimal
        Dim Loai_LT As Decimal
        Dim P1X As Decimal
        Dim P1Y As Decimal
        Dim P2X As Decimal
        Dim P2Y As Decimal
        ''' <summary>
        ''' A reference field, so copying a THONG_KE_LANHTO copies the reference and both copies
        ''' share one collection.
        ''' </summary>
        Dim Point3dCollection As Point3dCollection
    End Structure

    ''' <summary>
    ''' AutoCAD only accepts XData under a name that exists in the RegAppTable. The table is
    ''' upgraded to write only when the name is missing.
    ''' </summary>
    Public Sub AddRegAppTableRecordLT(ByVal regAppName As String)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim trans As Transaction = doc.TransactionManager.StartTransaction
        Using trans
            Dim rat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
            If Not rat.Has(regAppName) Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = regAppName
                rat.Add(ratr)
                trans.AddNewlyCreatedDBObject(ratr, True)
                ' Commit sits inside the If, so for an existing name the transaction ends
                ' uncommitted with nothing changed.
                trans.Commit()
            End If
        End Using
    End Sub

    Public Const XData_LT1 As String = "MELRONIA_1"
    Public Const XData_LT2 As String = "MELRONIA_2"
    Public Const XData_LT3 As String = "MELRONIA_3"
    Public Const XData_LT4 As String = "MELRONIA_4"
    Public Const XData_LT5 As String = "MELRONIA_5"
    Public Const XData_LT6 As String = "MELRONIA_6"
    Public Const XData_LT7 As String = "MELRONIA_7"
    Public Const XData_LT8 As String = "MELRONIA_8"
    Public Const XData_LT9 As String = "MELRONIA_9"
    Public Const XData_LT10 As String = "MELRONIA_10"
    Public Const XData_LT11 As String = "MELRONIA_11"
    Public Const XData_LT12 As String = "MELRONIA_12"
    Public Const XData_LT13 As String = "MELRONIA_13"
    Public Const XData_LT14 As String = "MELRONIA_14"

    Public Const APP_XDATA_LTOV As String = "MELRONIA_VALLAVAN"
    ''' <summary>
    ''' Plain fields rather than constants, so code can reassign them.
    ''' </summary>
    Public XData_LT01 As String = "MELRONIA_01"
    Public XData_LT02 As String = "MELRONIA_02"

End Module

Public Class LanhTo_info
    Public CVS As New DBObjectCollection
    Public Curve As Curve
    ''' <summary>
    ''' Passed to LanhTo as its count; it stays 1 unless the caller changes it.
    ''' </summary>
    Public Count As Integer = 1
    Public lt_Ltuong As Double = 0
    Public lt_NgamTuong As Double = 0
    Public lt_B1 As Double = 0
    Public lt_b2 As Double = 0
    Public lt_H1 As Double = 0
    Public lt_H2 As Double = 0
    Public lt_thep As Double = 0
    Public lt_Loai_LT As Double = 0

    Public Sub New(cv As Curve)
        Curve = cv
        Dim Result As ResultBuffer
        Result = cv.GetXDataForApplication(APP_XDATA_LTOV)
        If Result IsNot Nothing Then
            Dim typeData() As TypedValue = Result.AsArray()

            ' Entry 0 holds the application name, so the values sit at 1 to 8; more than 8 entries
            ' guarantees index 8 exists. Any value that fails to parse becomes 0.
            If typeData.Length > 8 Then
                Double.TryParse(typeData(1).Value.ToString, lt_Ltuong)
                Double.TryParse(typeData(2).Value.ToString, lt_NgamTuong)
                Double.TryParse(typeData(3).Value.ToString, lt_B1)
                Double.TryParse(typeData(4).Value.ToString, lt_b2)
                Double.TryParse(typeData(5).Value.ToString, lt_H1)
                Double.TryParse(typeData(6).Value.ToString, lt_H2)
                Double.TryParse(typeData(7).Value.ToString, lt_thep)
                Double.TryParse(typeData(8).Value.ToString, lt_Loai_LT)
            End If

            ' Only when XData exists, the stored length is replaced by the distance between the
            ' curve's first two points. Points (0,0,0) and (1200,0,0) give 1200.
            Dim point3dColl As Point3dCollection = Mat_Bang_Cot.Coords.Coordinates(cv)
            If point3dColl.Count > 1 Then
                lt_Ltuong = point3dColl(0).DistanceTo(point3dColl(1))
            End If

        End If
    End Sub

    Public Function ToLanhto() As LanhTo
        ' Argument order: "LT", count, length, embed, B1, b2, H1, H2, steel, type.
        Dim lt As New LanhTo("LT", Count, lt_Ltuong, lt_NgamTuong, lt_B1, lt_b2, lt_H1, lt_H2, lt_thep, lt_Loai_LT)
        lt.KL_LANHTO()
        Return lt
    End Function
End Class

''' <summary>
''' Lintel settings shared through the single sys_LanhTo instance in mdl_lanhto.
''' </summary>
Public Class sys_LanhTo_info
    Public Property NgamTuong_LT As Double
    Public Property B1_LT As Double
    Public Property B2_LT As Double
    Public Property H1_LT As Double
    Public Property H2_LT As Double
    Public Property CDo_LT As Double
    Public Property SL1_LT As Double
    Public Property Fi1_LT As Double
    Public Property Fi2_LT As Double
    Public Property A2_LT As Double
    Public Property Fi3_LT As Double
    Public Property A3_LT As Double
    Public Property Fi4_LT As Double
    Public Property A4_LT As Double
    Public Property Loai_LT As Double
    Public Property Tuong_Xay_Chen As Double
    Public Property TyLeMatCat As Double
    Public Property TyLeMatBang As Double


End Class
