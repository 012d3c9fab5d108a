' Declares the private state of the beam steel design window: a beam key and display name, a list
' of span members, a grid system and a design data object.
Imports System.Drawing.Drawing2D
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading


Namespace KHUNG_BTCT_3D
    Partial Public Class BeamSteelDesignForm
        Inherits Window

#If False Then ' BeamSteelDesignForm.InitSpanTab.vb declares ResultData, which the build takes
#Region "Public properties"
        Public Property ResultData As BeamDesignData
#End Region
#End If

#Region "Private properties"
        ''' <summary>
        ''' Starts as Nothing, like the other fields below, since none has an initializer.
        ''' </summary>
        Private _beamKey As String
        Private _displayName As String
        Private _spans As List(Of Member)
        Private _grid As GridSystem

        Private _data As BeamDesignData

#End Region

    End Class
End Namespace
