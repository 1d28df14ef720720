''' <summary>
''' The engine certificate of the licensee. The key is the licensee's own and does not ship with
''' this library, so this one is empty and Engine.Create refuses it (InvalidCertificateException).
''' </summary>
Module certificates
    Private m_certificate As SByte() = New SByte() {}

    Public ReadOnly Property GetCertificate As SByte()
        Get
            Return m_certificate
        End Get
    End Property
End Module
