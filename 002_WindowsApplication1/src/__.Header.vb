' Uses WMI to look for USB disk drives and reports whether any drive's PNPDeviceID contains
' USB_No; it stops at the first match and closes the result enumerator afterwards.
Imports Microsoft.Win32
Module Module0
    Public Function Usb_ari() As Boolean

        Dim SEARCH_OPTION As String
        Dim ManSea As Management.ManagementObjectSearcher
        Dim itemMO As Management.ManagementObject
        Dim ITEM_COLLECT As Management.ManagementObjectCollection
        Dim USTOR As Management.ManagementObjectCollection.ManagementObjectEnumerator
        Dim USB_list As String
        Dim ans As Boolean
        ' The function returns False when no USB drive is found or none matches.
        ans = False
        'USB列挙の場合
        SEARCH_OPTION = "SELECT * FROM Win32_DiskDrive where InterfaceType='USB'"
        '管理オブジェクト検索子の作成
        Try
            ManSea = New Management.ManagementObjectSearcher("root\CIMV2", SEARCH_OPTION)
            '検索実行（実行結果をゲット）
            ITEM_COLLECT = ManSea.Get()
            USTOR = ITEM_COLLECT.GetEnumerator
            '「ItemColTor.GetEnumerator」で結果の列挙子取得
            While USTOR.MoveNext
                'アイテム毎に処理
                itemMO = USTOR.Current
                USB_list = itemMO.GetPropertyValue("PNPDeviceID")
                ' This is a substring test, not an equality test.
                If USB_list.Contains(USB_No) Then
                    ans = True
                    Exit While
                End If
            End While
        Finally

            ' USTOR stays Nothing if the search fails before enumeration, and errors still
            ' propagate because there is no Catch.
            If USTOR IsNot Nothing Then
                CType(USTOR, IDisposable).Dispose()

            End If

        End Try
        Return ans
    End Function
  
End Module
