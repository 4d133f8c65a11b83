' Translates English message strings by looking them up in a shared table keyed by the exact
' English text. The table is built on the first Localize call. InitializeMessages fills it with
' Japanese texts only when the current culture's name starts with "ja"; in any other culture the
' table stays empty and every message comes back unchanged. The table is built once and kept, so a
' later change of culture has no effect unless InitializeMessages is called again.
Namespace ZipDecryption
Friend Class MessageLocalizer
    ''' <summary>
    ''' Nothing until first use; afterwards it maps English keys to translated text for the culture
    ''' seen when it was filled.
    ''' </summary>
    Private Shared messages As Hashtable
    ''' <summary>
    ''' Private, so the class is used only through its Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Keys must match exactly, including punctuation, trailing spaces and {0} placeholders; each
    ''' translated text keeps the same placeholder as its key.
    ''' </summary>
    Friend Shared Function Localize(ByVal key As String) As String
        If messages Is Nothing Then
            InitializeMessages()
        End If

        ' The Hashtable indexer yields Nothing for a missing key, so TryCast gives Nothing and the
        ' key itself is returned.
        Dim ret As String = TryCast(messages(key), String)
        If ret Is Nothing Then
            Return key
        Else
            Return ret
        End If
    End Function

    ''' <summary>
    ''' Replaces any earlier table, so calling it again rebuilds the entries for the culture that is
    ''' current at that moment.
    ''' </summary>
    Friend Shared Sub InitializeMessages()
        messages = New Hashtable

        ' gather resource strings for current culture
        Dim cu As String = Globalization.CultureInfo.CurrentCulture.Name
        ' Matches "ja" and region forms such as "ja-JP". Hashtable.Add throws on a repeated key,
        ' so each English text may appear only once below.
        If cu.StartsWith("ja") Then
            messages.Add("Bad parameters in call to Adler.update.", "Adler.update 呼び出しにおける不正なパラメータです。")
            messages.Add("Bad parameters in call to CRC32.update.", "CRC32.update 呼び出しにおける不正なパラメータです。")
            messages.Add("baseStream must be writable stream.", "baseStream は書き込み可能なストリームでなければなりません。")
            messages.Add("C1ZStreamReader needs a readable stream.", "C1ZStreamReader には読み込み可能なストリームが必要です。")
            messages.Add("Cannot find entry '{0}'.", "エントリ'{0}'を見つけることができません。")
            messages.Add("Cannot overwrite hidden file.", "隠しファイルに上書きできません。")
            messages.Add("Cannot overwrite read-only file.", "読み取り専用のファイルに上書きできません。")
            messages.Add("Cannot overwrite system file.", "システムファイルに上書きできません。")
            messages.Add("Can't add a zip file to itself.", "Zip ファイルにそれ自身を追加できません。")
            messages.Add("Can't extract entry over parent zip file.", "親の Zip ファイル外にエントリを抽出できません。")
            messages.Add("Can't write data after call to Finish().", "Finish() 呼び出しの後にデータを書き込むことはできません。")
            messages.Add("Central dir not found.", "中央のディレクトリが見つかりません。")
            messages.Add("Compression method not supported by C1Zip.", "C1Zip がサポートしない圧縮方法です。")
            messages.Add("Disk spanning not supported.", "ディスク分割機能はサポートしていません。")
            messages.Add("Error deflating: ", "deflate 中のエラーです。")
            messages.Add("Error extracting entry from Zip file.", "Zip ファイルからのエントリの抽出エラーです。")
            messages.Add("Error inflating: ", "inflate 中のエラーです。")
            messages.Add("Error reading data from Zip file (file may be corrupted).", "Zip ファイルからのデータ読み込みエラーです（ファイルが壊れています）。")
            messages.Add("Error writing data to Zip file (file may be corrupted).", "Zip ファイルへのデータ書き込みエラーです（ファイルが壊れています）。")
            messages.Add("Failed to initialize compressed stream.", "圧縮されたストリームの初期化に失敗しました。")
            messages.Add("File not found: '{0}'.", "ファイルが見つかりません: '{0}'")
            messages.Add("Invalid destination folder: ", "展開先フォルダが不正です。")
            messages.Add("Invalid index or entry name.", "インデックスまたはエントリ名が不正です。")
            messages.Add("Invalid password: can't decrypt data.", "パスワードが不正です：データを復号化できません。")
            messages.Add("Password not set: can't decrypt data.", "パスワードが設定されていません：データを復号化できません。")
            messages.Add("Read not supported.", "読み込みはサポートされていません。")
            messages.Add("Seek not supported. ", "シークはサポートされていません。")
            messages.Add("SetLength not supported.", "SetLength はサポートされていません。")
            messages.Add("This is not a Zip file (wrong signature).", "これは Zip ファイルではありません（不正な署名）。")
            messages.Add("Write not supported.", "書き込みはサポートされていません。")
            messages.Add("Zip file format unrecognized (bytesBeforeZip != 0).", "Zip ファイルの書式が認識できません（bytesBeforeZip が０ではありません）")
            messages.Add("Zip file is corrupted (wrong comment size).", "Zip ファイルが壊れています（不正なコメントサイズ）。")
            messages.Add("Zip file is corrupted (wrong entry comment size).", "Zip ファイルが壊れています（不正なエントリコメントのサイズ）。")
            messages.Add("Zip file is corrupted (wrong entry headers).", "Zip ファイルが壊れています（不正なエントリヘッダ）。")
            messages.Add("Zip file is corrupted (wrong entry name size).", "Zip ファイルが壊れています（不正なエントリ名のサイズ）。")
            messages.Add("Zip file is corrupted (wrong header size).", "Zip ファイルが壊れています（不正なヘッダサイズ）。")
        End If
    End Sub

End Class
End Namespace
