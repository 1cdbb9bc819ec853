' Displays pictures supplied as raw bytes, stretched to fill the control. Assigning a byte array
' stores it and shows the decoded image, while null, DBNull or any value that is not a byte array
' clears the shown image.
Option Explicit On
Option Strict Off

Imports DalteTia
Imports DalteTia.LogModule

Public Class FCPictureBox
    Inherits PictureBox

    Dim m_sLastError As YWMessage
    Dim m_bytePIC As Byte()

    Public Sub New()
        MyBase.New()
        Me.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Public Property PICByte() As Object
        Get
            Return m_bytePIC
        End Get

        Set(ByVal Value As Object)

            If Value Is Nothing OrElse _
              IsDBNull(Value) OrElse _
              Not TypeOf Value Is Byte() Then
                ' PIC数据是空的话，作清除操作
                If (Not Me.Image Is Nothing) Then
                    Me.Image = Nothing
                    m_bytePIC = Nothing
                End If

            Else
                m_bytePIC = Value

                ' The bytes are stored before decoding, so the getter returns them even if this
                ' decode throws.
                Me.Image = PICFileLib.Bytes2Image(Value)
            End If


        End Set
    End Property
End Class
