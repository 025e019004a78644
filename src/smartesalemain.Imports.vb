Imports System
Imports System.XML
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Net.Mail
Imports System.Management
Imports PdaTInventorySto.smartesalemain
Imports OpenNETCF.Net.Mail
Imports OpenNETCF.Net.Smtp

Partial Public Class smartesalemain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region
End Class
