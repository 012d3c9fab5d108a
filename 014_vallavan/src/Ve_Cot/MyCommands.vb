' Registers three AutoCAD commands, TKCNEW, CCD_VALLAVAN and VCOT_VALLAVAN, that run identical
' steps. Each shows the shared frmMain as a modal dialog and, only when it closes with OK, draws
' the columns through mdl8.rcc_draw_Columns(False). The same form object is shown on every run.
Option Explicit On

Imports Autodesk.AutoCAD.Runtime

Namespace Ve_Cot


    Public Class MyCommands
        <CommandMethod("TKCNEW")>
        Public Shared Sub TKC_New_VALLAVAN()

            Dim kq As System.Windows.Forms.DialogResult = FRMS.frmMain.ShowDialog()
            If (kq = Windows.Forms.DialogResult.OK) Then

                ' An OK with a column count of zero or less draws nothing, so
                ' mdl8.rcc_draw_Columns is reached only when column data exists.
                If (Data_Column_Num > 0) Then

                    Call mdl8.rcc_draw_Columns(False)


                End If

            End If

        End Sub  ' TKC_New_VALLAVAN

        <CommandMethod("CCD_VALLAVAN")>
        Public Shared Sub TKC_New_VALLAVAN1()

            Dim kq As System.Windows.Forms.DialogResult = FRMS.frmMain.ShowDialog()
            If (kq = Windows.Forms.DialogResult.OK) Then

                If (Data_Column_Num > 0) Then

                    Call mdl8.rcc_draw_Columns(False)


                End If

            End If

        End Sub  ' TKC_New_VALLAVAN1

        <CommandMethod("VCOT_VALLAVAN")>
        Public Shared Sub TKC_New_VALLAVAN2()

            Dim kq As System.Windows.Forms.DialogResult = FRMS.frmMain.ShowDialog()
            If (kq = Windows.Forms.DialogResult.OK) Then

                If (Data_Column_Num > 0) Then

                    Call mdl8.rcc_draw_Columns(False)


                End If

            End If

        End Sub  ' TKC_New_VALLAVAN2

    End Class  ' MyCommands


End Namespace
