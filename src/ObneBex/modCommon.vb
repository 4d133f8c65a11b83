' Holds the PowerPoint version setting and the text helpers the test form uses, which convert text
' to full-width or uppercase through StrConv.
Option Strict On
Option Explicit On 
Imports System.Security.Cryptography
Imports Microsoft.Win32

Namespace ObneBex
Module modCommon

#Region "共通定数定義"

    'PowerPointのバージョン
    Public PPT_VERSION As String

#End Region

    Public Function ConvertWide(ByVal strSource As String) As String

        ConvertWide = StrConv(strSource, vbWide)

    End Function

    Public Function ConvertUpper(ByVal strSource As String) As String

        ConvertUpper = StrConv(strSource, vbUpperCase)

    End Function


End Module
End Namespace
