Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Imports EvvaLinCommon.ManagedEnums

Namespace MessagingService.Notifications
    ''' <summary>
    ''' Turns a message type into a WPF image source. None and a missing bitmap both yield Nothing.
    ''' </summary>
    Public Class TEMPEnumToImageConvertForNot
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object _
            Implements IValueConverter.Convert
            Dim imageSource As Object
            ' CType takes a boxed message type or a value convertible to it; anything else throws
            ' rather than returning Nothing.
            Dim messageType As NotificationMessageType = CType(value, NotificationMessageType)
            ' None is checked first, so it never reaches the bitmap lookup.
            If messageType = NotificationMessageType.None Then
                imageSource = Nothing
            Else
                Dim iconBitmap As System.Drawing.Bitmap = ThisTempEnumFunc(messageType)
                If iconBitmap Is Nothing Then
                    imageSource = Nothing
                Else
                    ' Int32Rect.Empty copies the whole bitmap, and FromEmptyOptions keeps its
                    ' original pixel size. The copy no longer needs the GDI handle.
                    Dim hBitmap As IntPtr = iconBitmap.GetHbitmap()
                    ' The WPF bitmap source is copied from a GDI handle, so GetHbitmap must run
                    ' first and the handle must stay valid until this call returns.
                    imageSource = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap,
                                                                      IntPtr.Zero, Int32Rect.Empty,
                                                                      System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
                    ' Each GetHbitmap call allocates a new GDI object that the garbage collector
                    ' does not free, so skipping this would leak one handle per conversion.
                    DeleteObject(hBitmap)
                End If
            End If
            Return imageSource
        End Function

        ''' <summary>
        ''' Frees the GDI handle from GetHbitmap; its success flag is ignored.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("gdi32.dll")>
        Private Shared Function DeleteObject(hObject As IntPtr) As Boolean
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object _
            Implements IValueConverter.ConvertBack
            ' No image maps back to a message type, so bindings using this converter are meant to
            ' be one-way.
            Return Nothing
        End Function

        Public Function ThisTempEnumFunc(type As NotificationMessageType) As System.Drawing.Bitmap
            Return Nothing
        End Function
    End Class
End Namespace
