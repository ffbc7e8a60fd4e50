''' <summary>
''' Reads identifying text for the first non-USB disk drive, the baseboard and the processor through
''' WMI queries, with each function standing alone and sharing no state or call order. Each returns
''' one property of the first object its query yields, or an empty string when no object comes back,
''' the property is Nothing, or any exception is raised.
''' </summary>
Module fl_GetHardwareID
    '获取硬盘序列号
    Function GetHardDriveID() As String
        Try
            ' Setting the result first means an empty result set, which skips the loop, still
            ' returns "".
            GetHardDriveID = ""
            Dim gID As String
            Dim oDisk As Management.ManagementBaseObject
            ' The InterfaceType filter leaves USB drives out, and the value returned is the
            ' drive's Model property.
            Dim query As New Management.SelectQuery("Select * from Win32_DiskDrive where InterfaceType<>'USB'")
            Dim oSearcher As New Management.ManagementObjectSearcher(query)
            Dim oReturnCollection As Management.ManagementObjectCollection = oSearcher.Get
            For Each oDisk In oReturnCollection
                ' Only the first drive is examined: if its Model is Nothing the loop still exits,
                ' so later drives are never tried.
                If Not (oDisk.Item("Model") Is Nothing) Then
                    gID = oDisk.Item("Model").ToString
                    GetHardDriveID = gID
                    Exit For
                Else
                    GetHardDriveID = ""
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any failure, such as WMI being unavailable, becomes "", so callers cannot tell an
            ' error from missing data.
            GetHardDriveID = ""
        End Try
    End Function
    '获取主板序列号
    Function GetMainBoardID() As String
        Try
            GetMainBoardID = ""
            Dim gId As String
            Dim oMainBoard As Management.ManagementBaseObject
            Dim query As New Management.SelectQuery("Select * from Win32_BaseBoard")
            Dim oSearcher As New Management.ManagementObjectSearcher("Select * from Win32_BaseBoard")
            Dim oReturnCollection As Management.ManagementObjectCollection = oSearcher.Get
            For Each oMainBoard In oReturnCollection
                ' As with the disk, only the first baseboard object counts, and a Nothing
                ' SerialNumber ends the search with "".
                If Not (oMainBoard("SerialNumber") Is Nothing) Then
                    gId = oMainBoard("SerialNumber").ToString
                    GetMainBoardID = gId
                    Exit For
                Else
                    GetMainBoardID = ""
                    Exit For
                End If
            Next
        Catch ex As Exception
            GetMainBoardID = ""
        End Try
    End Function
    '获取CPU序列号
    Function GetCPUID() As String
        Try
            GetCPUID = ""
            Dim gID As String
            Dim oCPU As Management.ManagementBaseObject
            Dim query As New Management.SelectQuery("Select * from Win32_Processor")
            Dim oSearcher As New Management.ManagementObjectSearcher(query)
            Dim oReturnCollection As Management.ManagementObjectCollection = oSearcher.Get
            For Each oCPU In oReturnCollection
                ' On a machine with several processors, only the first one's ProcessorId is used.
                If Not (oCPU("ProcessorId") Is Nothing) Then
                    gID = oCPU("ProcessorId").ToString
                    GetCPUID = gID
                    Exit For
                Else
                    GetCPUID = ""
                    Exit For
                End If
            Next
        Catch ex As Exception
            GetCPUID = ""
        End Try
    End Function

End Module
