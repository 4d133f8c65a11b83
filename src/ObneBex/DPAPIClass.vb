' Converts strings to and from Windows DPAPI-protected Base64 text tied to the current user
' account, so no key file is needed. The output of ProtectedString is the input that
' UnProtectedString expects. Any failure returns an empty string instead of throwing.
Imports ObneBex
Imports System.Security.Cryptography
Imports System.Text

Namespace ObneBex
''' <summary>
''' ファイルなしで暗号化/復号化するクラス
''' </summary>
''' <remarks></remarks>
Public Class DPAPIClass

	''' <summary>
	''' 暗号化文字列取得
	''' </summary>
	''' <param name="strSrc">暗号化される文字列</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function ProtectedString(strSrc As String) As String
		Try
			Dim saveByte As Byte() = Encoding.UTF8.GetBytes(strSrc)
			Dim saveResult As Byte() = _
						 System.Security.Cryptography.ProtectedData.Protect(saveByte, Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)

			' Base64 turns the binary ciphertext into plain text that can be stored as a string.
			Return Convert.ToBase64String(saveResult)
		Catch ex As Exception
			Return ""
		End Try
	End Function

	''' <summary>
	''' 復号化文字列取得
	''' </summary>
	''' <param name="strSrc">復号化する文字列</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function UnProtectedString(strSrc As String) As String
		Try
			' Input that is not valid Base64, or was protected under another user account, throws
			' here and ends in the empty-string result.
			Dim loadByte As Byte() = Convert.FromBase64String(strSrc)
			Dim loadResult As Byte() = _
				System.Security.Cryptography.ProtectedData.Unprotect(loadByte, Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser)
			'文字列に変換 
			Return Encoding.UTF8.GetString(loadResult)
		Catch ex As Exception
			Return ""
		End Try
	End Function

End Class
End Namespace
