''' <summary>
''' Holds four public URL strings shared across the program, for a website, YouTube, Facebook and
''' Zalo.
''' </summary>
Module Module_vallavan
    Public link_WB As String = "http://www.site-one.example/"
    Public link_YTB As String = "https://www.youtube.com/@examplechannel?sub_confirmation=1"
    Public link_FB As String = "https://www.facebook.com/examplepage"
    Public link_ZL As String = "https://zalo.me/g/examplegroup"
End Module
