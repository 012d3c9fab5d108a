' Writes a fixed set of default drawing settings, both numbers and "R,G,B" colour strings, as
' string values under one HKEY_CURRENT_USER key, one value per call to Save_sxCAD_Regedit.
Imports Microsoft.Win32

Imports System.Security.Cryptography
Module mdl_setupsxCAD

    ''' <summary>
    ''' Each call overwrites any existing value of that name, so running this resets all seventeen
    ''' settings. Integer defaults reach the String parameter as text, so 30 is stored as "30".
    ''' </summary>
    Public Sub sxCAD_SETUP()
        Save_sxCAD_Regedit("Neo_thep_MD", 30)
        Save_sxCAD_Regedit("thep_chan_Cot_MD", 300)
        Save_sxCAD_Regedit("baove_thep_MD", 25)
        Save_sxCAD_Regedit("hatch_bt_MD", 10)
        Save_sxCAD_Regedit("caochu_MD", 70)
        Save_sxCAD_Regedit("kc2dim_MD", 150)
        Save_sxCAD_Regedit("ky_hieu_rai_thep_MD", "a")
        Save_sxCAD_Regedit("RGB_BT", "255,255,255")
        Save_sxCAD_Regedit("RGB_DIM", "101,101,101")
        Save_sxCAD_Regedit("RGB_DUT", "101,101,101")
        Save_sxCAD_Regedit("RGB_KHAC", "102,102,102")
        Save_sxCAD_Regedit("RGB_MC", "255,0,255")
        Save_sxCAD_Regedit("RGB_TC", "0,255,0")
        Save_sxCAD_Regedit("RGB_TD", "255,127,0")
        Save_sxCAD_Regedit("RGB_TEXT", "191,255,0")
        Save_sxCAD_Regedit("RGB_TEXT_MC", "0,255,191")
        Save_sxCAD_Regedit("RGB_TRUC", "101,101,101")

    End Sub
    ''' <summary>
    ''' SetValue creates the key if it is missing and stores NoiDung as a string value named
    ''' Name_Value.
    ''' </summary>
    Public Sub Save_sxCAD_Regedit(ByVal Name_Value As String, ByVal NoiDung As String)
        Dim strKeyPath As String
        strKeyPath = "HKEY_CURRENT_USER\Software\sxcad_altarix.com\mong_don"
        My.Computer.Registry.SetValue(strKeyPath, Name_Value, NoiDung)


    End Sub

End Module
