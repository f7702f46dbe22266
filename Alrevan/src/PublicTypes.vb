''' <summary>
''' Holds a table from integer status codes to the messages shown to users, filled once in the
''' constructor. Some messages include the product name passed in. Callers read ErrMessages by code,
''' and a code that is not listed gets the dictionary's usual missing-key behaviour, such as an
''' exception from the indexer or False from TryGetValue. Dictionary.Add throws on a repeated key,
''' and the Try/Catch would then swallow the error and keep only the entries added before it. The
''' keys as shown are all distinct, so the full table is built.
''' </summary>
Friend Class PublicTypes
    Public ErrMessages As New Dictionary(Of Integer, String)

    Sub New(ByVal SotwareName As String)
        Try
            ErrMessages.Add(2, SotwareName + " can not open because a file is missing. Please contact support for further assistance. (Error 2)")
            ErrMessages.Add(16, "License has expired. Please contact support team to extend your license")
            ErrMessages.Add(17, "The evaluation period has expired")
            ErrMessages.Add(32, "All licenses are in use, there is no free license.")
            ErrMessages.Add(64, "This license was canceled. Please contact your system administrator for more details.")
            ErrMessages.Add(128, SotwareName + " can not open because invalid file permissions. Please contact support for further assistance. (Error 128)")
            ErrMessages.Add(256, "This license does include the requested module. Please contact support for further assistance.")
            ErrMessages.Add(257, "Activation process failed due to invalid activation key. Please contact support for further assistance. (Error 257) ")
            ErrMessages.Add(258, "Activation process failed due to invalid activation key. Please contact support for further assistance. (Error 258)")
            ErrMessages.Add(512, SotwareName + " can not open because a file is corrupted. Please contact support for further assistance. (Error 512)")
            ErrMessages.Add(3001, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3001)")
            ErrMessages.Add(3002, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3002)")
            ErrMessages.Add(3003, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3003)")
            ErrMessages.Add(3004, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3004)")
            ErrMessages.Add(3005, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3005)")
            ErrMessages.Add(3006, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3006)")
            ErrMessages.Add(3007, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3007)")
            ErrMessages.Add(3008, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3008)")
            ErrMessages.Add(3009, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3009)")
            ErrMessages.Add(3010, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3010)")
            ErrMessages.Add(3011, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3011)")
            ErrMessages.Add(3012, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3012)")
            ErrMessages.Add(3013, "Activation process failed due to server failure. Please contact support for further assistance. (Error 3013)")
            ErrMessages.Add(3014, "Activation process failed due to server failure. Problem with the time difference between client and Activation Server 6. (Error 3014)")
            ErrMessages.Add(1024, "License details do not match computer specification. Please contact support for further assistance. (Error 1024) ")
            ErrMessages.Add(2048, "The license is invalid. Please contact support for further assistance.")
            ErrMessages.Add(5000, "Activation process was canceled")
            ErrMessages.Add(16382, SotwareName + " can not open because computer date was altered. Please contact support team for a new activation key.")
            ErrMessages.Add(16384, SotwareName + " can not open. Please contact support for further assistance.")
            ErrMessages.Add(100, "Email was sent successfully.")
            ErrMessages.Add(101, "A failure occur while sending e-mail.")
            ErrMessages.Add(102, "Please contact support for further assistance.")
            ErrMessages.Add(200, "Your license does not support this version. Please contact support for further assistance.")
        Catch ex As Exception

        End Try
    End Sub

End Class
