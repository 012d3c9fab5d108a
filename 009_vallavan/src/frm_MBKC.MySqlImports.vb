Imports MySql.Data.MySqlClient
Imports System.Management

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

End Class
