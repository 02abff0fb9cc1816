Imports System.IO

Module Mod_AccesFichiers

    ''' <summary>
    ''' Replaces the contents of Lines with every line of the file. On a read error, it keeps the
    ''' lines read so far.
    ''' </summary>
    Public Sub RecupereFile(ByVal FileName As String, ByRef Lines As List(Of String))
        Dim text As String

        Lines.Clear()

        Try
            Using MyReader As New StreamReader(FileName)

                Do
                    text = MyReader.ReadLine
                    ' The Nothing that marks end of file is added here and removed in Finally, so
                    ' an empty file yields an empty list.
                    Lines.Add(text)
                    If text Is Nothing Then
                        Exit Do
                    End If
                Loop

                MyReader.Close()
            End Using

        Catch ex As Exception
            MessageBox.Show("Erreur de lecture du fichier : " & FileName)

        Finally
            'supprimer la dernière ligne nulle du fichier
            If Lines.Count > 0 AndAlso Lines(Lines.Count - 1) Is Nothing Then
                Lines.RemoveAt(Lines.Count - 1)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Collects the lines after the first line equal to BlocName, ignoring case and outer spaces.
    ''' Collection stops before "#ENDBLOC" or the first empty line. Neither the header nor the end
    ''' line is kept. Without an end line, it reads to end of file.
    ''' </summary>
    Public Sub RecupereBlocFile(ByVal FileName As String, ByVal BlocName As String, ByRef Lines As List(Of String))
        Dim source As Integer
        Dim test As Boolean = False
        Dim quitter As Boolean = False
        Dim text As String
        Dim recherche As String = BlocName.ToUpper.Trim

        Lines.Clear()
        Try
            source = FreeFile()
            FileOpen(source, FileName, OpenMode.Input)
            While (Not EOF(source) And Not quitter)
                text = LineInput(source)
                If test Then '= true
                    'on est dans le bloc défini par begin et end
                    If text.ToUpper = "#ENDBLOC" Or text = "" Then
                        'on est à la fin du bloc (detection de EndBloc)
                        test = False
                        quitter = True
                    Else
                        'on ajoute les infos de la ligne lue dans la liste de la procedure
                        Lines.Add(text)
                    End If
                Else '= false
                    'on recherche un bloc débutant par le mot-clé défini dans #Header 
                    If text.ToUpper.Trim = recherche.Trim Then
                        'on vient de détecter l'entrée du bloc recherché (detection de Header)
                        test = True
                    End If
                End If
            End While

        Catch
            MessageBox.Show("Erreur Lecture Fichier " & FileName)
        Finally
            FileClose(source)
        End Try

    End Sub
End Module
