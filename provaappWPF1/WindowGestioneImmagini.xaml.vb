' Lets the user set, replace or clear the picture shown by the main window's Immagine control,
' which every handler reaches by casting Application.Current.MainWindow to MainWindow. An image
' can come from a file picker or from the clipboard, or the user can open a browser image search
' built from the main window's rich text. Choosing a file, pasting an image successfully or
' removing the image closes this window. The hint labels start hidden and are shown only while the
' pointer is over their button.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports Microsoft.Win32

Public Class WindowGestioneImmagine
    Private Sub WindowGestioneImmagine_Loaded(sender As Object, e As RoutedEventArgs)
        InfoScegliFile.Visibility = Visibility.Hidden
        InfoIncollaImmagine.Visibility = Visibility.Hidden
        InfoWebSearch.Visibility = Visibility.Hidden

        Dim mainWin = CType(Application.Current.MainWindow, MainWindow)
        ' The remove button is shown only when there is an image to remove. Collapsed also frees
        ' its layout space, unlike the Hidden used for the hints.
        If mainWin.Immagine.Source Is Nothing Then
            RimuoviImmagineButton.Visibility = Visibility.Collapsed
        Else
            RimuoviImmagineButton.Visibility = Visibility.Visible
        End If

        ' A TextRange spanning the whole document yields its plain text, and Trim drops
        ' surrounding whitespace and line breaks. The result previews the query that
        ' WebSearchButton_Click will send.
        Dim NeoTesto As String = New TextRange(mainWin.RichTxtTARGET.Document.ContentStart, mainWin.RichTxtTARGET.Document.ContentEnd).Text.Trim()
        TestoWebSearchRun.Text = NeoTesto

    End Sub

    ''' <summary>
    ''' PreviewKeyDown tunnels from the window down, so Escape closes the window even when a child
    ''' control has focus.
    ''' </summary>
    Private Sub WindowGestioneImmagine_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        If e.Key = Key.Escape Then
            Me.Close()
            e.Handled = True
        End If
    End Sub
    Private Sub ScegliFileButton_Click(sender As Object, e As RoutedEventArgs) Handles ScegliFileButton.Click
        Dim fileDialog As New OpenFileDialog()
        fileDialog.Filter = "Image files (*.jpg, *.jpeg, *.png, *.bmp)|*.jpg;*.jpeg;*.png;*.bmp"
        Dim result As Boolean? = fileDialog.ShowDialog()

        ' ShowDialog returns a nullable Boolean, and only an explicit True loads the file.
        ' Cancelling still reaches Me.Close below.
        If result = True Then
            Dim selectedImage As New BitmapImage(New Uri(fileDialog.FileName))
            Dim mainWin = CType(Application.Current.MainWindow, MainWindow)
            mainWin.Immagine.Visibility = Visibility.Hidden
            mainWin.Immagine.Visibility = Visibility.Visible
            mainWin.Immagine.Source = selectedImage
            mainWin.Activate()
        End If
        Me.Close()
    End Sub
    Private Sub ScegliFileButton_MouseEnter(sender As Object, e As MouseEventArgs)
        InfoScegliFile.Visibility = Visibility.Visible
    End Sub

    Private Sub ScegliFileButton_MouseLeave(sender As Object, e As MouseEventArgs)
        InfoScegliFile.Visibility = Visibility.Hidden
    End Sub
    Private Sub IncollaImmagineButton_Click(sender As Object, e As RoutedEventArgs) Handles IncollaImmagineButton.Click
        ' Bitmap data is checked before file lists, so a copied picture is used directly and a
        ' file copied in the shell is loaded from disk.
        If Clipboard.ContainsImage() Then
            Dim clipboardImage As BitmapSource = Clipboard.GetImage()
            Dim mainWin = CType(Application.Current.MainWindow, MainWindow)
            mainWin.Immagine.Source = clipboardImage
            Me.Close()
        ElseIf Clipboard.ContainsFileDropList() Then
            Dim fileList As Specialized.StringCollection = Clipboard.GetFileDropList()
            If fileList.Count > 0 Then
                ' Only the first copied file is considered. For example, copying FOTO.JPG and
                ' note.txt loads FOTO.JPG, since the extension test ignores case.
                Dim filePath As String = fileList(0)
                If File.Exists(filePath) Then
                    If filePath.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase) OrElse
                       filePath.EndsWith(".jpeg", StringComparison.OrdinalIgnoreCase) OrElse
                       filePath.EndsWith(".png", StringComparison.OrdinalIgnoreCase) OrElse
                       filePath.EndsWith(".bmp", StringComparison.OrdinalIgnoreCase) Then
                        Dim fileImage As BitmapImage = New BitmapImage(New Uri(filePath))
                        Dim mainWin = CType(Application.Current.MainWindow, MainWindow)
                        mainWin.Immagine.Source = fileImage
                        Me.Close()
                        ' Returning skips the error message, so reaching that message means the
                        ' file is missing or has an unsupported extension. An empty list shows no
                        ' message.
                        Return
                    End If
                End If
                MessageBox.Show("Il file copiato non è un'immagine supportata.", "Errore", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Else
            MessageBox.Show("Nessuna immagine o file immagine trovato negli appunti.", "Errore", MessageBoxButton.OK, MessageBoxImage.Error)
        End If
    End Sub

    Private Sub IncollaImmagineButton_MouseEnter(sender As Object, e As MouseEventArgs)
        InfoIncollaImmagine.Visibility = Visibility.Visible
    End Sub

    Private Sub IncollaImmagineButton_MouseLeave(sender As Object, e As MouseEventArgs)
        InfoIncollaImmagine.Visibility = Visibility.Hidden
    End Sub

    Private Sub WebSearchButton_Click(sender As Object, e As RoutedEventArgs)
        Dim mainWin = CType(Application.Current.MainWindow, MainWindow)
        Dim NeoTesto As String = New TextRange(mainWin.RichTxtTARGET.Document.ContentStart, mainWin.RichTxtTARGET.Document.ContentEnd).Text.Trim()
        ' Escaping makes the text safe in a query string, so "gatto nero" becomes "gatto%20nero".
        ' tbm=isch requests image results, and empty text opens the image search home page
        ' instead.
        Dim EncodedText As String = Uri.EscapeDataString(NeoTesto)
        Dim SearchUrl As String
        If NeoTesto <> "" Then
            SearchUrl = $"https://www.google.com/search?tbm=isch&q={EncodedText}"
        Else
            SearchUrl = "https://www.google.com/imghp?hl=it&ogbl"
        End If
        ' UseShellExecute lets the operating system open the URL in the default browser. This
        ' window stays open.
        Dim psi As New ProcessStartInfo() With {
            .FileName = SearchUrl,
            .UseShellExecute = True
            }
        Process.Start(psi)
    End Sub

    Private Sub WebSearch_MouseEnter(sender As Object, e As MouseEventArgs)
        InfoWebSearch.Visibility = Visibility.Visible
    End Sub

    Private Sub WebSearch_MouseLeave(sender As Object, e As MouseEventArgs)
        InfoWebSearch.Visibility = Visibility.Hidden
    End Sub

    Private Sub RimuoviImmagineButton_Click(sender As Object, e As RoutedEventArgs) Handles RimuoviImmagineButton.Click
        Dim mainWin = CType(Application.Current.MainWindow, MainWindow)
        ' With Source set to Nothing, the remove button will be collapsed the next time this
        ' window loads.
        mainWin.Immagine.Source = Nothing
        Me.Close()
    End Sub

    Private Sub ChiudiFinestra_Click(sender As Object, e As MouseButtonEventArgs)
        Me.Close()
    End Sub
End Class
