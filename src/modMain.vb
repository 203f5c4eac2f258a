' Holds a module-level mail message and SMTP client, both declared WithEvents so handlers can
' receive their events.
Option Explicit On

Imports System.Math

Imports System.Data.SqlClient
Imports System.Web
Imports System.Net.Mail
Imports Microsoft.Web.WebView2.WinForms


Partial Module modMain

    Private WithEvents mailmsgH As Net.Mail.MailMessage
    Private WithEvents mailsmtpH As Net.Mail.SmtpClient

End Module
