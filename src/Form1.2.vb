Option Explicit On 

Imports System.ComponentModel
Imports System.Data.Common
Imports Microsoft.VisualBasic
Imports System.Media
Imports Microsoft.WindowsCE.Forms


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
