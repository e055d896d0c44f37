Imports System.Drawing.Imaging

Partial Module SkinManager

    Friend SkinDirectory As String
    Friend ScaleFactor As Single = 1
    Friend IsInitialized As Boolean = False
    ''' <summary>
    ''' FindUnusedGreyColour checks for exactly this grey (250, 250, 250). Keep the two in step if
    ''' this value changes.
    ''' </summary>
    Friend DefaultTransparentColour As Color = Color.FromArgb(255, 250, 250, 250)
    Friend DefaultBackColour As Color = Color.FromArgb(255, 250, 250, 250)
    Friend LocalizedText1 As String = String.Empty
    Friend LocalizedText2 As String = String.Empty
    Friend LocalizedText3 As String = String.Empty
    Friend LocalizedText4 As String = String.Empty
    Friend LocalizedText5 As String = String.Empty
    Friend LocalizedText6 As String = String.Empty
    Friend LocalizedText7 As String = String.Empty
    Friend LocalizedText8 As String = String.Empty
    Friend LocalizedText9 As String = String.Empty
    Friend LocalizedText10 As String = String.Empty
    Friend LocalizedText11 As String = String.Empty
    Friend IsMoving As Boolean = False
    Friend IsResizing As Boolean = False
    Friend LastPoint As Point = New Point(-1, -1)
    Friend StartPoint As Point = New Point(-1, -1)
    Friend CurrentSkin As SkinSettings ' Configuração/estilo atual da régua
    Friend SkinNames() As String ' Todas as skins localizadas disponíveis para utilização
    Friend NextSkinName As String = String.Empty
    Friend PreviousSkinName As String = String.Empty
    Friend LineOffsetX As Int32 = 0
    Friend LineOffsetY As Int32 = 0
    Friend WindowLeft As Int32 = 0
    Friend WindowTop As Int32 = 0
    Friend MouseAnchor As Point
    Friend Helper As ActionHelper = New ActionHelper
    Friend DrawMode As Integer = 1
    Friend TargetLength As Single = 0
    Friend SelectedIndex As Int32 = 0
    Friend HoverIndex As Int32 = 0
    Public CurrentImage As Image = Nothing
    Friend IsTracking As Boolean = True
    Friend IsSaving As Boolean = False
    ''' <summary>
    ''' This is evaluated once at start-up from IsTracking's initial value. It does not follow later
    ''' changes to IsTracking.
    ''' </summary>
    Friend IsNotTracking As Boolean = Not IsTracking
    Friend MouseOffset As Point
    Friend IsHelpShown As Boolean = True
    Friend IsQuickStartup As Boolean = False
    Friend IsFencedOnScreen As Boolean = True
    Friend IsAutoExpand As Boolean = False
    Friend IsLengthShown As Boolean = True
    Friend IsLoaded As Boolean = False
    Friend BumpStep As Int32 = 15
    Friend IsExitConfirmed As Boolean = False
    Friend IsHorizontalStartLocked As Boolean = False
    Friend IsHorizontalEndLocked As Boolean = False
    Friend IsVerticalStartLocked As Boolean = False
    Friend IsVerticalEndLocked As Boolean = False
    Friend Origin As New Point(0, 0)
    Friend WorkingArea As Rectangle
    Friend DpiScale As Single = 1 ' Define aumento ou diminuição de tamanho da régua ( 2 = 100% a mais, 1 = tamanho original, 0.5 = 50% )
    Friend TitleFont As New Font(StringDecoder.LookupString(-1266718839), 14, FontStyle.Regular, GraphicsUnit.Point, 0)
    Friend TextFont As New Font(StringDecoder.LookupString(-1266718839), 8, FontStyle.Regular, GraphicsUnit.Point, 0)
    ''' <summary>
    ''' These are the shared system Pen and Brush, not copies, so they must not be disposed or
    ''' changed.
    ''' </summary>
    Friend BlackPen As Pen = Pens.Black
    Friend BlackBrush As Brush = Brushes.Black
    Friend DefaultBackground As Bitmap
    Friend UserDataPath As String = Environment.GetEnvironmentVariable(StringDecoder.LookupString(-1266718734)) & StringDecoder.LookupString(-1266718745)
    Friend Screens() As Screen
    Friend Resources As System.Resources.ResourceManager
    Friend DpiSetting As Object = 10 ' Tamanho da marcação
    Friend IsDebugMode As Boolean = False
    Friend DefaultWidth As Integer = 948
    Friend DefaultHeight As Integer = 540

    ''' <summary>
    ''' Retorna o tamanho proporcional ao fator de escala DpiScale
    ''' </summary>
    ''' <param name="original">Tamanho original</param>
    ''' <returns>Tamanho escalado</returns>
    ''' <remarks></remarks>
    Friend Function ScaleSize(ByVal original As Size) As Size
        '################################################################################
        '# Função que retorna o tamanho proporcional ao fator de escala
        '################################################################################
        '
        If DpiScale = 1 Then
            ScaleSize = original
        Else
            ' The Single products are converted to Integer with VB's round-half-to-even. For
            ' example, 948 × 540 at 1.5 gives 1422 × 810, while 15 × 0.5 gives 8 and 5 × 0.5 gives
            ' 2.
            ScaleSize = New Size(original.Width * DpiScale, original.Height * DpiScale)
        End If

    End Function

    ''' <summary>
    ''' handle = Handle da janela
    ''' topMost = Se a janela fica sempre por cima ou não
    ''' </summary>
    ''' <param name="handle"></param>
    ''' <param name="topMost"></param>
    ''' <remarks></remarks>
    Friend Sub SetTopMost(ByVal handle As Int32, ByVal topMost As Boolean)
        '################################################################################
        '# Sub-rotina que coloca ou retira a janela escolhida da posição sempre por cima
        '################################################################################
        '
        Dim insertAfter As Int32 = -1 ' HWND_TOPMOST
        Dim flags As Int32 = 3 ' SWP_NOSIZE Or SWP_NOMOVE

        If topMost = True Then
            insertAfter = -1 ' HWND_TOPMOST
        Else
            insertAfter = -2 ' HWND_NOTOPMOST
        End If

        Try
            ' The zero position and size are ignored because flags keep the current position and
            ' size. Only the Z-order changes.
            NativeMethods.SetWindowPos(handle, insertAfter, 0, 0, 0, 0, flags)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Abre um arquivo com o programa associado a ele
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <remarks></remarks>
    Friend Sub OpenFile(ByVal fileName As String)
        '################################################################################
        '# Sub-rotina que abre um arquivo/programa através do shell
        '################################################################################
        '
        Try
            Dim shellProcess As New Process
            shellProcess.StartInfo.Verb = StringDecoder.LookupString(-1266718762)
            shellProcess.StartInfo.CreateNoWindow = True
            ' Verb only takes effect with UseShellExecute set to True, and shell execute requires
            ' RedirectStandardOutput to be False. These settings belong together. Failures are
            ' swallowed.
            shellProcess.StartInfo.UseShellExecute = True
            shellProcess.StartInfo.FileName = fileName
            shellProcess.StartInfo.RedirectStandardOutput = False
            shellProcess.Start()
            Application.DoEvents()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Desenha o ícone de fechar ( X dentro de um quadrado )
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawCloseIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha o ícone de fechar da régua
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)

        ' Desenhar a caixa
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)

        ' Desenhar o X dentro do quadrado
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + offset, bounds.Y + offset, bounds.X + 10 + offset, bounds.Y + 10 + offset)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 10 + offset, bounds.Y + offset, bounds.X + offset, bounds.Y + 10 + offset)

    End Sub

    ''' <summary>
    ''' Desenha o ícone do conta-gotas
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawEyedropIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha o ícone do conta-gotas
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        ' Every icon shape moves 5 px right and down when DpiSetting is 20, while the frame stays
        ' on bounds. This branch also raises the drop one pixel and lowers the stem one pixel.
        If DpiSetting = 20 Then
            Dim points(0 To 5) As Point
            points(0) = New Point(bounds.X + 3 + offset, bounds.Y + 3 + offset)
            points(1) = New Point(bounds.X + 3 + offset, bounds.Y + 2 + offset)
            points(2) = New Point(bounds.X + 5 + offset, bounds.Y + 1 + offset)
            points(3) = New Point(bounds.X + 7 + offset, bounds.Y + 2 + offset)
            points(4) = New Point(bounds.X + 5 + offset, bounds.Y + 5 + offset)
            points(5) = New Point(bounds.X + 5 + offset, bounds.Y + 7 + offset)
            g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
            g.DrawCurve(New Pen(CurrentSkin.LineBoxesColour), points)
            g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 5 + offset, bounds.Y + 10 + offset, bounds.X + 5 + offset, bounds.Y + 11 + offset)
        Else
            Dim points(0 To 5) As Point
            points(0) = New Point(bounds.X + 3 + offset, bounds.Y + 4 + offset)
            points(1) = New Point(bounds.X + 3 + offset, bounds.Y + 3 + offset)
            points(2) = New Point(bounds.X + 5 + offset, bounds.Y + 2 + offset)
            points(3) = New Point(bounds.X + 7 + offset, bounds.Y + 3 + offset)
            ' Assignment order does not matter here. DrawCurve follows index order 0 to 5.
            points(5) = New Point(bounds.X + 5 + offset, bounds.Y + 7 + offset)
            points(4) = New Point(bounds.X + 5 + offset, bounds.Y + 6 + offset)
            g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
            g.DrawCurve(New Pen(CurrentSkin.LineBoxesColour), points)
            g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 5 + offset, bounds.Y + 9 + offset, bounds.X + 5 + offset, bounds.Y + 10 + offset)
        End If

    End Sub

    ''' <summary>
    ''' Desenha o ícone de janela ( quadrado dentro de um quadrado )
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawWindowIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha o ícone de janela
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), New Rectangle(bounds.X + 2 + offset, bounds.Y + 2 + offset, 6, 6))

    End Sub

    ''' <summary>
    ''' Desenha o ícone de gravação ( quadrado preenchido )
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawRecordIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha o ícone de gravação
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        ' Unlike the other icons, this one uses a fixed Tomato fill, ignores the skin colour and
        ' draws no frame.
        g.FillRectangle(Brushes.Tomato, New Rectangle(bounds.X + 3 + offset, bounds.Y + 3 + offset, 5, 5))

    End Sub

    ''' <summary>
    ''' Desenha o ícone de círculo dentro de um quadrado
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawCircleIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha o ícone de círculo
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        g.DrawEllipse(New Pen(CurrentSkin.LineBoxesColour), New Rectangle(bounds.X + 2 + offset, bounds.Y + 2 + offset, 6, 6))

    End Sub

    ''' <summary>
    ''' Desenha o símbolo - ( menos ) dentro de um quadrado
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawMinimizeIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha símbolo de - (menos)
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 3 + offset, bounds.Y + 5 + offset, bounds.X + 7 + offset, bounds.Y + 5 + offset)

    End Sub

    ''' <summary>
    ''' Desenha o símbolo + ( mais ) dentro de um quadrado
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawPlusIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha símbolo de + (mais)
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 3 + offset, bounds.Y + 5 + offset, bounds.X + 7 + offset, bounds.Y + 5 + offset)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 5 + offset, bounds.Y + 2 + offset, bounds.X + 5 + offset, bounds.Y + 8 + offset)

    End Sub

    ''' <summary>
    ''' Desenha uma barra diagonal dentro de um quadrado
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawSlashIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha uma barra diagonal
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 10 + offset, bounds.Y + offset, bounds.X + offset, bounds.Y + 10 + offset)

    End Sub

    ''' <summary>
    ''' Desenha o símbolo de grade ( # ) dentro de um quadrado
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <remarks></remarks>
    Friend Sub DrawGridIcon(ByVal g As Graphics, ByVal bounds As Rectangle)
        '################################################################################
        '# Sub-rotina que desenha o símbolo de grade
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 4 + offset, bounds.Y + 2 + offset, bounds.X + 4 + offset, bounds.Y + 8 + offset)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 6 + offset, bounds.Y + 2 + offset, bounds.X + 6 + offset, bounds.Y + 8 + offset)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 2 + offset, bounds.Y + 4 + offset, bounds.X + 8 + offset, bounds.Y + 4 + offset)
        g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 2 + offset, bounds.Y + 6 + offset, bounds.X + 8 + offset, bounds.Y + 6 + offset)

    End Sub

    ''' <summary>
    ''' Desenha o símbolo de alinhamento da régua
    ''' vertical = Se True desenha na vertical, se False na horizontal
    ''' flipped = Se True desenha as linhas alinhadas ao lado oposto
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="bounds"></param>
    ''' <param name="vertical"></param>
    ''' <param name="flipped"></param>
    ''' <remarks></remarks>
    Friend Sub DrawAlignIcon(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal vertical As Boolean, ByVal flipped As Boolean)
        '################################################################################
        '# Sub-rotina que desenha a marcação de alinhamento
        '################################################################################
        '
        Dim offset As Int32 = If(DpiSetting = 20, 5, 0)
        g.DrawRectangle(New Pen(CurrentSkin.LineBoxesColour), bounds)
        ' The three strokes sit at 2, 5 and 8 px, with the middle one longer (7 px against 4 px).
        ' Flipped anchors them to the far edge at 10 instead of 0.
        If vertical = True Then
            If flipped = True Then
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 2 + offset, bounds.Y + 6 + offset, bounds.X + 2 + offset, bounds.Y + 10 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 5 + offset, bounds.Y + 3 + offset, bounds.X + 5 + offset, bounds.Y + 10 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 8 + offset, bounds.Y + 6 + offset, bounds.X + 8 + offset, bounds.Y + 10 + offset)
            Else
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 2 + offset, bounds.Y + offset, bounds.X + 2 + offset, bounds.Y + 4 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 5 + offset, bounds.Y + offset, bounds.X + 5 + offset, bounds.Y + 7 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 8 + offset, bounds.Y + offset, bounds.X + 8 + offset, bounds.Y + 4 + offset)
            End If
        Else
            If flipped = True Then
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 6 + offset, bounds.Y + 2 + offset, bounds.X + 10 + offset, bounds.Y + 2 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 3 + offset, bounds.Y + 5 + offset, bounds.X + 10 + offset, bounds.Y + 5 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + 6 + offset, bounds.Y + 8 + offset, bounds.X + 10 + offset, bounds.Y + 8 + offset)
            Else
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + offset, bounds.Y + 2 + offset, bounds.X + 4 + offset, bounds.Y + 2 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + offset, bounds.Y + 5 + offset, bounds.X + 7 + offset, bounds.Y + 5 + offset)
                g.DrawLine(New Pen(CurrentSkin.LineBoxesColour), bounds.X + offset, bounds.Y + 8 + offset, bounds.X + 4 + offset, bounds.Y + 8 + offset)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Aguarda a liberação do arquivo no caminho filePath durante até timeout milisegundos.
    ''' Entre uma tentativa e outra aguarda sleepTime milisegundos.
    ''' </summary>
    ''' <param name="filePath">Caminho completo do arquivo ( path ) com arquivo ( file ) e extensão, se houver</param>
    ''' <param name="timeout">Milisegundos: 1000 = um segundo</param>
    ''' <param name="sleepTime">Tempo de repouso entre um teste e outro</param>
    ''' <returns>Verdadeiro caso o arquivo esteja liberado</returns>
    ''' <remarks></remarks>
    Public Function WaitForFileAccess(ByVal filePath As String, ByVal timeout As Int32, ByVal sleepTime As Int32) As Boolean
        '################################################################################
        '# Função aguarda a liberação do arquivo durante até timeout milisegundos
        '================================================================================
        Dim fileFound As Boolean = False, fileReleased As Boolean = False, fileNumber As Integer
        ' A timeout of 0 sets bolKeep, so the loop body runs exactly once, as a single check.
        Dim deadline As DateTime = Now.AddMilliseconds(timeout)
        Dim bolKeep As Boolean = (timeout = 0)

        Try
            While Now < deadline Or bolKeep
                bolKeep = False
                If Not fileFound Then ' Verifica se o arquivo existe
                    Try
                        GetAttr(filePath)
                        fileFound = True
                    Catch ex As Exception

                    End Try
                End If
                If fileFound Then ' Verifica se o arquivo está acessível / não está bloqueado
                    Try
                        fileNumber = FreeFile()
                        ' LockReadWrite asks for sole access. The open succeeds only when no other
                        ' handle on the file is open, and that success is what counts as released.
                        FileOpen(fileNumber, filePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockReadWrite)
                        FileClose(fileNumber)
                        ' Se chegar aqui, o arquivo está livre
                        sleepTime = 0
                        fileReleased = True
                        Exit While
                    Catch exception As Exception
                        fileReleased = False
                    End Try
                End If
                ' DoEvents keeps the window responsive during the wait, so UI events can run
                ' inside this call.
                Application.DoEvents()
                If sleepTime > 0 Then System.Threading.Thread.Sleep(sleepTime)
            End While
        Catch exception As Exception

        End Try

        ' This returns False when the file never appeared or stayed locked until the deadline.
        Return fileReleased

    End Function

    ''' <summary>
    ''' Cria ou remove o atalho de inicialização do programa conforme o parâmetro
    ''' </summary>
    ''' <param name="mode">Modo de operação do atalho</param>
    ''' <remarks></remarks>
    Friend Sub ManageStartupShortcut(ByVal mode As String)
        '################################################################################
        '# Sub-rotina que cria ou remove o atalho do programa na pasta de inicialização
        '================================================================================
        Dim exeName As String = StringDecoder.LookupString(-1266718773)
        Dim strPath As String = String.Empty
        Dim strFile As String = String.Empty
        Dim shortcutPath As String = String.Empty

        ' Every failure in this routine is swallowed, so the startup folder simply stays as it
        ' was.
        Try
            ' When the running path contains both marker texts, the startup folder is left
            ' untouched.
            Dim exePath As String = System.Environment.CurrentDirectory & StringDecoder.LookupString(-1266713965) & exeName
            If exePath.Contains(StringDecoder.LookupString(-1266718914)) AndAlso exePath.Contains(StringDecoder.LookupString(-1266718935)) Then
                Exit Sub
            End If

            ' Caminho do atalho na pasta de inicialização
            strPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Startup)
            strFile = exeName & StringDecoder.LookupString(-1266718947)
            shortcutPath = strPath & StringDecoder.LookupString(-1266713965) & strFile

            ' In this mode an existing shortcut whose target contains the current path is kept as
            ' is. A shortcut with any other target is switched to the mode that runs both the
            ' delete and create blocks below. A missing shortcut is only created.
            If mode = StringDecoder.LookupString(-1266727341) Then
                If System.IO.File.Exists(shortcutPath) Then
                    Dim folders As Object = CallByName(CreateObject(StringDecoder.LookupString(-1266718954)), StringDecoder.LookupString(-1266718850), CallType.Get, System.Environment.SpecialFolder.Startup)
                    Dim shortcut As Object = CallByName(folders, StringDecoder.LookupString(-1266718866), CallType.Get, strFile)
                    ' Contains means any target path that includes exePath is accepted as current.
                    If CallByName(CallByName(shortcut, StringDecoder.LookupString(-1266718882), CallType.Get), StringDecoder.LookupString(-1266718900), CallType.Get).ToString().Contains(exePath) Then
                        Exit Sub
                    End If
                    mode = StringDecoder.LookupString(-1266718911)
                Else
                    mode = StringDecoder.LookupString(-1266722680)
                End If
            End If

            If mode = StringDecoder.LookupString(-1266728398) OrElse mode = StringDecoder.LookupString(-1266718911) Then
                Try ' Deletar o atalho ( .LNK )
                    ' This is the same path as shortcutPath, built again.
                    If System.IO.File.Exists(strPath & StringDecoder.LookupString(-1266713965) & exeName & StringDecoder.LookupString(-1266718947)) Then
                        CallByName(CreateObject(StringDecoder.LookupString(-1266719050)), StringDecoder.LookupString(-1266719087), CallType.Method, strPath & StringDecoder.LookupString(-1266713965) & exeName & StringDecoder.LookupString(-1266718947))
                    End If
                Catch
                End Try
            End If

            If mode = StringDecoder.LookupString(-1266722680) OrElse mode = StringDecoder.LookupString(-1266718911) Then
                If Not System.IO.File.Exists(shortcutPath) Then
                    Try ' Criar o atalho ( .LNK )
                        Dim shortcut As Object
                        Dim shell As Object = CreateObject(StringDecoder.LookupString(-1266719104))
                        Dim curDir As String = System.Environment.CurrentDirectory

                        shortcut = CallByName(shell, StringDecoder.LookupString(-1266718996), CallType.Get, strPath & StringDecoder.LookupString(-1266719013))
                        CallByName(shortcut, StringDecoder.LookupString(-1266719188), CallType.Let, CallByName(shell, StringDecoder.LookupString(-1266719201), CallType.Get, curDir & StringDecoder.LookupString(-1266713965) & exeName))
                        CallByName(shortcut, StringDecoder.LookupString(-1266719108), CallType.Let, CallByName(shell, StringDecoder.LookupString(-1266719201), CallType.Get, curDir))
                        CallByName(shortcut, StringDecoder.LookupString(-1266719131), CallType.Let, 4)
                        CallByName(shortcut, StringDecoder.LookupString(-1266719145), CallType.Let, CallByName(shell, StringDecoder.LookupString(-1266719201), CallType.Get, curDir & StringDecoder.LookupString(-1266713965) & exeName & StringDecoder.LookupString(-1266719168)))
                        CallByName(shortcut, StringDecoder.LookupString(-1266719306), CallType.Let, StringDecoder.LookupString(-1266719322))
                        CallByName(shortcut, StringDecoder.LookupString(-1266719341), CallType.Method)
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Carrega e atualiza as variáveis de REGIONALIZAÇÃO do programa.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub InitializeLanguage()
        '################################################################################
        '# Sub-rotina que configura o idioma do programa e carrega os recursos regionais
        '================================================================================
        If SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266719356) Then

            Dim languageCode As String = String.Empty
            Dim myPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

            If System.IO.File.Exists(myPath & StringDecoder.LookupString(-1266719242)) Then
                Dim reader As System.IO.StreamReader
                Dim firstLine As String
                reader = New System.IO.StreamReader(myPath & StringDecoder.LookupString(-1266719242))
                firstLine = reader.ReadLine()
                reader.Close()
                reader.Dispose()
                languageCode = Trim(firstLine)
            End If
            ' Only a two-character code from the file is accepted. Anything else falls back to the
            ' default value before the late-bound check.
            If languageCode.Length <> 2 Then languageCode = StringDecoder.LookupString(-1266719275)

            Dim languages As Object = StringDecoder.LookupString(-1266719284)
            If Not CBool(CallByName(languages, StringDecoder.LookupString(-1266719448), CallType.Get, languageCode)) Then
                languageCode = StringDecoder.LookupString(-1266719275)
            End If

            Select Case languageCode
                Case StringDecoder.LookupString(-1266719275) ' Pega o idioma do usuário
                    If System.Globalization.CultureInfo.CurrentUICulture.ToString.ToUpper.Contains(StringDecoder.LookupString(-1266719463)) Then
                        languageCode = StringDecoder.LookupString(-1266724956)
                    Else
                        languageCode = StringDecoder.LookupString(-1266726828)
                    End If
                Case StringDecoder.LookupString(-1266726662)
                    languageCode = StringDecoder.LookupString(-1266719475)
            End Select

            SettingsHolder.Settings.Language = languageCode
            SettingsHolder.Settings.Save()
        End If

        Try
            ' Here the stored value is normalised. Codes longer than two characters with a known
            ' prefix become a fixed value, and two prefixes are replaced whatever their length.
            ' Anything unmatched gets the default. Settings are saved only when the value changes.
            If SettingsHolder.Settings.Language.ToUpper <> StringDecoder.LookupString(-1266728342) AndAlso SettingsHolder.Settings.Language.ToUpper <> StringDecoder.LookupString(-1266719463) Then
                If SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728354)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266725009)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728367)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726634)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728381)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726910)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728531)) Then
                    SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266719475)
                    SettingsHolder.Settings.Save()
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728545)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726545)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728540)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726755)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728518)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726588)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728376)) Then
                    If SettingsHolder.Settings.Language.Length > 2 Then
                        SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726875)
                        SettingsHolder.Settings.Save()
                    End If
                ElseIf SettingsHolder.Settings.Language.ToUpper.StartsWith(StringDecoder.LookupString(-1266728554)) Then
                    SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726701)
                    SettingsHolder.Settings.Save()
                Else
                    SettingsHolder.Settings.Language = StringDecoder.LookupString(-1266726828)
                    SettingsHolder.Settings.Save()
                End If
            End If

            ' Definir o idioma da interface a partir da configuração
            If SettingsHolder.Settings.Language <> Globalization.CultureInfo.CurrentUICulture.ToString Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(SettingsHolder.Settings.Language)
            End If
        Catch
        End Try

        '##########################################
        ' Carregar o arquivo de recursos para uso
        '##########################################
        Resources = New System.Resources.ResourceManager(StringDecoder.LookupString(-1266719487), System.Reflection.Assembly.GetExecutingAssembly())

        ' Both loads read from Resources, so they must run after it is created above.
        LoadLocalizedStrings()
        LoadExtraStrings()

    End Sub

    ''' <summary>
    ''' Carrega os textos regionais do programa
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub LoadLocalizedStrings()
        '################################################################################
        '# Sub-rotina que carrega os recursos regionais do programa
        '################################################################################
        '
        LocalizedText1 = Resources.GetString(StringDecoder.LookupString(-1266719381))
        LocalizedText2 = Resources.GetString(StringDecoder.LookupString(-1266719396))
        LocalizedText3 = Resources.GetString(StringDecoder.LookupString(-1266719407))
        LocalizedText4 = Resources.GetString(StringDecoder.LookupString(-1266719414))
        LocalizedText5 = Resources.GetString(StringDecoder.LookupString(-1266719553))
        LocalizedText6 = Resources.GetString(StringDecoder.LookupString(-1266719568))
        LocalizedText7 = Resources.GetString(StringDecoder.LookupString(-1266719579))
        LocalizedText9 = Resources.GetString(StringDecoder.LookupString(-1266719586))
        LocalizedText10 = Resources.GetString(StringDecoder.LookupString(-1266719597))
        LocalizedText8 = Resources.GetString(StringDecoder.LookupString(-1266719612))

    End Sub

    ''' <summary>
    ''' Carrega os textos regionais adicionais do programa
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub LoadExtraStrings()
        LocalizedText11 = Resources.GetString(StringDecoder.LookupString(-1266719495))
    End Sub

    ''' <summary>
    ''' Retorna a pasta de um caminho, incluindo a última barra
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetParentFolder(ByVal path As String) As String
        '################################################################################
        '# Remove o arquivo da string buscando a última barra
        '################################################################################
        '
        Try
            Dim Pos As Int32
            If path.Length > 0 Then
                ' The scan runs right to left with 1-based Mid and returns everything up to and
                ' including the last of either separator. No separator, an empty path or Nothing
                ' gives an empty string.
                For Pos = path.Length To 1 Step -1
                    If Mid(path, Pos, 1) = StringDecoder.LookupString(-1266713965) Or Mid(path, Pos, 1) = StringDecoder.LookupString(-1266719502) Then
                        Return Left(path, Pos)
                    End If
                Next
            End If
            Return String.Empty
        Catch
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Retorna somente os caracteres de text que estão em validChars
    ''' </summary>
    ''' <param name="text">Texto inicial</param>
    ''' <param name="validChars">Caractéres válidos para serem incluídos</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Friend Function FilterCharacters(ByVal text As String, ByVal validChars As String) As String
        '################################################################################
        '# Função que retorna uma string somente com caracteres válidos
        '================================================================================
        '
        Dim index, textLength As Integer
        Dim result As String = String.Empty

        Try
            textLength = Len(text)
            For index = 1 To textLength
                ' Each character is kept only if it appears in validChars. For example, "a1b2"
                ' with the digits as validChars gives "12". A text of Nothing gives an empty
                ' result, because Len(Nothing) is 0.
                If (validChars.IndexOf(Mid(text, index, 1)) <> -1) Then
                    result = result + Mid(text, index, 1)
                End If
            Next
        Catch
            ' An exception, for example when validChars is Nothing, returns an empty string, not a
            ' partial result.
            result = String.Empty
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Carrega SkinNames. Lista de skins disponíveis
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadSkinNames()

        '################################################################################
        '# Carrega todas as skins a partir do caminho especificado em SkinDirectory
        '################################################################################
        '
        Dim arr(5000) As String
        Dim j As Int32
        ' SkinDirectory must exist. GetFiles on a missing folder throws, and nothing here catches
        ' it.
        Dim dirInfo As New System.IO.DirectoryInfo(SkinDirectory)
        Dim fileInfo As System.IO.FileInfo() = dirInfo.GetFiles(StringDecoder.LookupString(-1266719510))
        j = 0
        Dim f As System.IO.FileInfo
        For Each f In fileInfo
            arr(j) = f.Name.Replace(StringDecoder.LookupString(-1266719543), String.Empty).Replace(StringDecoder.LookupString(-1266727529), String.Empty)
            j += 1
        Next
        If j > 0 Then
            ' The array is cut to the files actually found before sorting, so no empty slots reach
            ' Array.Sort.
            ReDim Preserve arr(j - 1)
            ' Organiza os arquivos
            Array.Sort(arr)
        Else
            ' With no matching files, SkinNames becomes Nothing, not an empty array.
            arr = Nothing
        End If
        SkinNames = arr ' lista de skins existentes
        arr = Nothing

    End Sub

    ''' <summary>
    ''' Retorna o nome traduzido de uma skin nativa
    ''' </summary>
    ''' <param name="skinName">Nome interno da skin</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetLocalizedSkinName(ByVal skinName As String) As String
        '################################################################################
        '# Seleciona o nome da skin a ser apresentado
        '################################################################################
        '
        Dim strSkin As String = skinName
        If Not SettingsHolder.Settings.Language.StartsWith(StringDecoder.LookupString(-1266719275)) Then
            Select Case skinName
                ' Each native internal name maps to a resource text, and GetInternalSkinName holds
                ' the exact inverse. Change both together, or a translated name will no longer
                ' find its file.
                Case StringDecoder.LookupString(-1266725726)
                    strSkin = Resources.GetString(StringDecoder.LookupString(-1266719690))
                Case StringDecoder.LookupString(-1266727677)
                    strSkin = Resources.GetString(StringDecoder.LookupString(-1266719701))
                Case StringDecoder.LookupString(-1266727576)
                    strSkin = Resources.GetString(StringDecoder.LookupString(-1266719716))
                Case StringDecoder.LookupString(-1266727585)
                    strSkin = Resources.GetString(StringDecoder.LookupString(-1266719727))
            End Select
        End If
        Return strSkin

    End Function

    ''' <summary>
    ''' Retorna o nome interno de uma skin nativa a partir do nome traduzido
    ''' </summary>
    ''' <param name="skinName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetInternalSkinName(ByVal skinName As String) As String
        '################################################################################
        '# Seleciona o nome interno da skin
        '################################################################################
        '
        Dim internalName As String = skinName
        If Not SettingsHolder.Settings.Language.StartsWith(StringDecoder.LookupString(-1266719275)) Then
            If skinName = Resources.GetString(StringDecoder.LookupString(-1266719690)) Then
                internalName = StringDecoder.LookupString(-1266725726)
            ElseIf skinName = Resources.GetString(StringDecoder.LookupString(-1266719701)) Then
                internalName = StringDecoder.LookupString(-1266727677)
            ElseIf skinName = Resources.GetString(StringDecoder.LookupString(-1266719716)) Then
                internalName = StringDecoder.LookupString(-1266727576)
            ElseIf skinName = Resources.GetString(StringDecoder.LookupString(-1266719727)) Then
                internalName = StringDecoder.LookupString(-1266727585)
            End If
        End If

        Return internalName

    End Function

    ''' <summary>
    ''' Cria o caminho dos diretórios. Cria somente os não existentes
    ''' path = Caminho para verificação de diretórios
    ''' </summary>
    ''' <param name="path"></param>
    ''' <remarks></remarks>
    Friend Sub EnsureDirectoryExists(ByVal path As String)
        '################################################################################
        '# Cria o caminho dos diretórios
        ' Cria somente os não existentes
        '================================================================================
        '
        Dim vLeft As String, i As Integer

        ' The first three characters are taken as the root and never created. Paths shorter than
        ' four characters do nothing.
        If path.Length >= 4 Then

            ' create the directory
            vLeft = Left(path, 3)
            For i = 4 To Len(path)
                ' At each separator, the prefix before it is created if missing. Each level's
                ' failure is swallowed, so the routine keeps going.
                If Mid(path, i, 1) = StringDecoder.LookupString(-1266713965) Then
                    Try
                        If Not IO.Directory.Exists(vLeft) Then
                            IO.Directory.CreateDirectory(vLeft)
                        End If
                    Catch
                    End Try
                End If
                vLeft = vLeft & Mid(path, i, 1)
            Next i

            ' A path ending in a separator already had its last folder created inside the loop.
            If Not path.EndsWith(StringDecoder.LookupString(-1266713965)) Then
                Try
                    IO.Directory.CreateDirectory(vLeft)
                Catch
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Seleciona a próxima skin da lista e a grava como skin atual
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SelectNextSkin()
        '################################################################################
        '# Sub-rotina carrega o próximo nome de skin para apresentação e gravação
        '################################################################################
        '
        ' Carrega todas as skins
        LoadSkinNames()

        ' Somente uma skin disponível
        If SkinNames Is Nothing OrElse SkinNames.Length = 1 Then
            ' With no skin file or a single skin nothing is loaded or saved, and PreviousSkinName
            ' keeps its old value.
            NextSkinName = CurrentSkin.SkinName
            Exit Sub
        End If

        ' Localiza a posição da skin atual
        Dim Pos As Int32 = 0
        For Pos = 0 To SkinNames.Length - 1
            If SkinNames(Pos) = CurrentSkin.SkinName Then Exit For
        Next

        ' A próxima skin
        CurrentSkin.SkinName = SkinNames((Pos + 1) Mod SkinNames.Length)
        ' Atualiza a configuração
        LoadSkin(CurrentSkin.SkinName)

        SettingsHolder.Settings.CurrentSkinName = CurrentSkin.SkinName
        SettingsHolder.Settings.Save()

        ComputeAdjacentSkins()

    End Sub

    ''' <summary>
    ''' Obtém a próxima e a anterior skin habilitadas em relação à skin atual
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ComputeAdjacentSkins()
        '################################################################################
        '# Sub-rotina que obtém os nomes da próxima e da anterior skin habilitadas
        '################################################################################
        '
        ' Próxima
        Dim counter As Int32, walker As Int32
        Dim max As Int32 = SkinNames.Length()

        ' Caminha até a posição da skin atual no laço...
        For counter = 0 To max - 1
            If SkinNames(counter) = CurrentSkin.SkinName Then Exit For
        Next
        walker = counter

        ' Each loop stops after one round of the list; with no skin enabled it ends on the current
        ' skin (or the first, when the current one is not in the list).
        Do
            walker = (walker + 1) Mod max
        Loop Until IsSkinEnabled(SkinNames(walker)) = True OrElse walker = counter Mod max
        NextSkinName = SkinNames(walker)

        ' Anterior
        walker = counter
        Do
            walker = walker - 1
            If walker < 0 Then walker = max - 1
        Loop Until IsSkinEnabled(SkinNames(walker)) = True OrElse walker = counter Mod max

        PreviousSkinName = SkinNames(walker)

    End Sub

    ''' <summary>
    ''' Verifica se a skin está habilitada
    ''' Retorna:
    ''' True: Skin válida e habilitada
    ''' False: Skin desabilitada ou arquivo inválido
    ''' </summary>
    ''' <param name="skinName">Nome da Skin (STR)</param>
    ''' <returns>Habilitada ( True ) ou Não disponível ao uso ( False )</returns>
    ''' <remarks></remarks>
    Friend Function IsSkinEnabled(ByVal skinName As String) As Boolean
        '################################################################################
        '# Função verifica se a skin está disponível para selecioná-la
        '================================================================================
        '
        skinName = GetInternalSkinName(skinName)
        IsSkinEnabled = False

        Try
            Dim path As String
            path = SkinDirectory & StringDecoder.LookupString(-1266727466) & skinName & StringDecoder.LookupString(-1266727529)

            SkinStore(Of galvorix.Ruler).Load(path)
            IsSkinEnabled = SkinStore(Of galvorix.Ruler).Load(path).SkinEnabled

        Catch ex As Exception
            MsgBox(ex.Message)
            MsgBox(Resources.GetString(StringDecoder.LookupString(-1266719734)) & StringDecoder.LookupString(-1266727407) & skinName, MsgBoxStyle.Exclamation, Resources.GetString(StringDecoder.LookupString(-1266724496)))
        End Try

    End Function

    ''' <summary>
    ''' Grava a skin atual com o nome skinName no diretório de skins
    ''' </summary>
    ''' <param name="skinName"></param>
    ''' <remarks></remarks>
    Friend Sub SaveSkin(ByVal skinName As String)
        '################################################################################
        '# Sub-rotina que grava o xml de configuração da skin atual
        '################################################################################
        '
        skinName = GetInternalSkinName(skinName)

        Dim path As String
        path = SkinDirectory & StringDecoder.LookupString(-1266727466) & skinName & StringDecoder.LookupString(-1266727529)

        Try
            Dim skinFile As New galvorix.Ruler()
            With skinFile
                ' The stored Name comes from the current skin, not from skinName. Saving under
                ' another file name therefore keeps the current skin's name inside the XML.
                .Name = GetInternalSkinName(CurrentSkin.SkinName)
                .SkinEnabled = CurrentSkin.SkinEnabled
                .LineBoxes = CurrentSkin.LineBoxesColour
                .LineTicksAndSides = CurrentSkin.LineTicksAndSidesColour
                .Numbers = CurrentSkin.NumbersColour
                .LineLength = CurrentSkin.LineLengthColour
                .LineMeasuring = CurrentSkin.LineMeasuringColour
                .LineMidpoint = CurrentSkin.LineMidpointColour
                .LineThirds = CurrentSkin.LineThirdsColour
                .LineGoldenRatio = CurrentSkin.LineGoldenRatioColour
                .TransparencyColour = CurrentSkin.TransparencyColour
                .Tiled = CurrentSkin.Tiled
                .HorizontalRotation = CurrentSkin.HorizontalRotation
                .VerticalRotation = CurrentSkin.VerticalRotation
                ' New bitmaps are built from the current backgrounds, so the saved object does not
                ' hold the same Image instances as CurrentSkin. A Nothing background throws here
                ' and ends in the message below.
                .HorizontalBackground = New System.Drawing.Bitmap(CurrentSkin.HorizontalBackground)
                .VerticalBackground = New System.Drawing.Bitmap(CurrentSkin.VerticalBackground)
                .BackgroundImageFileName = CurrentSkin.BackgroundImageFileName
                .Opacity = CurrentSkin.Opacity
            End With

            SkinStore(Of galvorix.Ruler).Save(skinFile, path)
        Catch
            MsgBox(Resources.GetString(StringDecoder.LookupString(-1266719632)) & StringDecoder.LookupString(-1266727407) & skinName, MsgBoxStyle.Exclamation, Resources.GetString(StringDecoder.LookupString(-1266724496)))
        End Try

    End Sub

    ''' <summary>
    ''' Carrega a skin skinName do diretório de skins para a skin atual, o inverso de SaveSkin.
    ''' Retorna False quando o arquivo não pode ser lido.
    ''' </summary>
    Friend Function LoadSkin(ByVal skinName As String) As Boolean
        skinName = GetInternalSkinName(skinName)

        Dim path As String
        path = SkinDirectory & StringDecoder.LookupString(-1266727466) & skinName & StringDecoder.LookupString(-1266727529)

        Try
            Dim skinFile As galvorix.Ruler = SkinStore(Of galvorix.Ruler).Load(path)
            With CurrentSkin
                .SkinName = skinFile.Name
                .SkinEnabled = skinFile.SkinEnabled
                .LineBoxesColour = skinFile.LineBoxes
                .LineTicksAndSidesColour = skinFile.LineTicksAndSides
                .NumbersColour = skinFile.Numbers
                .LineLengthColour = skinFile.LineLength
                .LineMeasuringColour = skinFile.LineMeasuring
                .LineMidpointColour = skinFile.LineMidpoint
                .LineThirdsColour = skinFile.LineThirds
                .LineGoldenRatioColour = skinFile.LineGoldenRatio
                .TransparencyColour = skinFile.TransparencyColour
                .Tiled = skinFile.Tiled
                .HorizontalRotation = skinFile.HorizontalRotation
                .VerticalRotation = skinFile.VerticalRotation
                .HorizontalBackground = skinFile.HorizontalBackground
                .VerticalBackground = skinFile.VerticalBackground
                .BackgroundImageFileName = skinFile.BackgroundImageFileName
                .Opacity = skinFile.Opacity
            End With
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Apaga o arquivo da skin skinName do diretório de skins
    ''' </summary>
    Friend Sub RemoveSkin(ByVal skinName As String)
        skinName = GetInternalSkinName(skinName)
        IO.File.Delete(SkinDirectory & StringDecoder.LookupString(-1266727466) & skinName & StringDecoder.LookupString(-1266727529))
    End Sub

    ''' <summary>
    ''' Remove o atributo de somente leitura de um arquivo
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <remarks></remarks>
    Friend Sub ClearReadOnlyAttribute(ByVal filePath As String)
        '################################################################################
        '# Sub-rotina que elimina o atributo de somente leitura caso exista.
        '################################################################################
        Try
            Dim fi As New IO.FileInfo(filePath)
            With fi
                ' The mask clears only the ReadOnly bit and keeps every other attribute.
                If (.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    .Attributes = (.Attributes And (Not IO.FileAttributes.ReadOnly))
                End If
            End With
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Carrega a configuração padrão da skin atual
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ResetSkinDefaults()
        '################################################################################
        '# Sub-rotina que configura os valores padrão da skin atual
        '################################################################################
        '
        With CurrentSkin
            .SkinEnabled = True
            .LineBoxesColour = Color.Black
            .LineTicksAndSidesColour = Color.Black
            .LineTicksAndSidesColour = Color.Black
            .NumbersColour = Color.Black
            .LineLengthColour = Color.Green
            .LineMeasuringColour = Color.Red
            .LineMidpointColour = Color.Blue
            .LineThirdsColour = Color.SteelBlue
            .LineGoldenRatioColour = Color.Gold
            .TransparencyColour = DefaultTransparentColour
            .Tiled = False
            .HorizontalRotation = 1
            .VerticalRotation = 1
            .Opacity = 1.0F

            ' Skins nativas
            If .SkinName = StringDecoder.LookupString(-1266725726) OrElse .SkinName = StringDecoder.LookupString(-1266727677) OrElse .SkinName = StringDecoder.LookupString(-1266727576) OrElse .SkinName = StringDecoder.LookupString(-1266727585) Then
                LoadSkinImages(.SkinName)
                Exit Sub
            End If

            DefaultBackground = New Bitmap(ImageResources.Grid)

            ' Backgrounds
            .HorizontalBackground = New Bitmap(ImageResources.Grid)
            .VerticalBackground = New Bitmap(ImageResources.Grid)

            .BackgroundImageFileName = StringDecoder.LookupString(-1266713148)
        End With

    End Sub

    ''' <summary>
    ''' Carrega as imagens das skins nativas do programa
    ''' </summary>
    ''' <param name="skinName"></param>
    ''' <remarks></remarks>
    Friend Sub LoadSkinImages(ByVal skinName As String)
        '################################################################################
        '# Sub-rotina que configura as skins nativas internamente
        '################################################################################
        '
        skinName = GetInternalSkinName(skinName)

        With CurrentSkin
            .SkinEnabled = True
            .Tiled = False
            .BackgroundImageFileName = StringDecoder.LookupString(-1266713287)

            Select Case skinName

                Case StringDecoder.LookupString(-1266725726)
                    .HorizontalBackground = New Bitmap(ImageResources.External)
                    ' Only this skin changes VerticalRotation and turns its vertical image 90
                    ' degrees. The other native skins keep whatever rotation values CurrentSkin
                    ' already had.
                    .VerticalRotation = 2
                    .VerticalBackground = New Bitmap(ImageResources.External)
                    .VerticalBackground.RotateFlip(RotateFlipType.Rotate90FlipNone)

                Case StringDecoder.LookupString(-1266727677)
                    .HorizontalBackground = New Bitmap(ImageResources.Media)
                    .VerticalBackground = New Bitmap(ImageResources.Media)
                    ' Only this skin changes Opacity. The others keep the current value, which is
                    ' 1.0 when called from ResetSkinDefaults.
                    .Opacity = 0.5

                Case StringDecoder.LookupString(-1266727576)
                    .HorizontalBackground = New Bitmap(ImageResources.Trying)
                    .VerticalBackground = New Bitmap(ImageResources.Trying)

                Case StringDecoder.LookupString(-1266727585)
                    .HorizontalBackground = New Bitmap(ImageResources.Media)
                    .VerticalBackground = New Bitmap(ImageResources.Media)

                Case Else
                    ' An unknown name still leaves SkinEnabled, Tiled and BackgroundImageFileName
                    ' changed by the lines above the Select. Only the images and rotation are
                    ' untouched.
                    Exit Sub

            End Select
        End With

    End Sub

    ''' <summary>
    ''' Retorna um valor booleano se o ponto está dentro de qualquer uma das telas
    ''' </summary>
    ''' <param name="offset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function IsPointOnScreen(ByVal offset As Point) As Boolean
        '################################################################################
        '# Executa um laço pelas telas para verificar se o ponto está dentro de qualquer uma delas
        '################################################################################
        '
        Dim screenNow As Point = New Point(WindowLeft + offset.X, WindowTop + offset.Y)
        ' Check all monitors in the system
        Dim touching As Boolean = False
        ' Screens must be filled before this call. The point is WindowLeft/WindowTop plus offset.
        ' Rectangle.Contains excludes the right and bottom edges, so on a 1920-wide screen at 0, x
        ' = 1919 is inside and x = 1920 is not.
        For counter As Int32 = 0 To Screens.Length() - 1
            If Screens(counter).Bounds.Contains(screenNow) Then
                touching = True
                Exit For
            End If
        Next

        Return touching

    End Function

    ''' <summary>
    ''' Retorna uma cópia da imagem com a opacidade indicada
    ''' </summary>
    ''' <param name="image">Imagem tipo Drawing.Image</param>
    ''' <param name="opacity">Opacidade de 0 a 1</param>
    ''' <returns>Returns a Drawing.Image set to a ColorMatrix</returns>
    ''' <remarks></remarks>
    Public Function ApplyOpacity(ByVal image As Image, ByVal opacity As Single) As Image
        '################################################################################
        '# Função que aplica opacidade aos pixels de uma imagem
        '################################################################################
        '
        Try
            Dim bmp As Bitmap
            ' The copy has the source's pixel size and the default 32-bit ARGB format, so the
            ' scaled alpha is kept. The caller owns the returned bitmap.
            bmp = New Bitmap(image.Width, image.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                Dim matrix As New ColorMatrix
                ' A new ColorMatrix starts as identity, so only alpha is scaled. For example, at
                ' opacity 0.5 a pixel with alpha 200 is drawn with alpha 100.
                matrix.Matrix33 = opacity
                Dim att As New ImageAttributes
                att.SetColorMatrix(matrix, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)
                g.DrawImage(image, New System.Drawing.Rectangle(0, 0, bmp.Width, bmp.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, att)
            End Using
            ApplyOpacity = bmp
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' On failure the error is shown and Nothing is returned, so callers must handle
            ' Nothing.
            ApplyOpacity = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Retorna um tom de cinza que não é usado na imagem, caso ela use o cinza 250
    ''' </summary>
    ''' <param name="image"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function FindUnusedGreyColour(ByVal image As Bitmap) As Color
        '################################################################################
        '# Função que procura um tom de cinza não utilizado pelos pixels opacos da imagem
        '################################################################################
        '
        Dim unusedGrey As Color = Color.FromArgb(255, 1, 1, 1)
        Dim bmap As Bitmap
        ' This table has one flag per RGB value, 256 × 256 × 256 = 16,777,216 Booleans (about 16
        ' MB), because VB array bounds are inclusive. Only fully opaque pixels (A = 255) are
        ' recorded, so semi-transparent pixels never block a grey.
        Dim colourUsed(255, 255, 255) As Boolean

        Try
            bmap = image

            For x As Int32 = 0 To bmap.Width() - 1
                For y As Int32 = 0 To bmap.Height() - 1
                    Dim col As Color = bmap.GetPixel(x, y)
                    If col.A = 255 Then
                        colourUsed(col.R, col.G, col.B) = True
                    End If
                Next
            Next

            ' When grey 250 is not used by any opaque pixel, the function returns (1, 1, 1)
            ' without searching. When it is used, the search starts at 2 and stops at the first
            ' free grey. For example, with opaque 250 and 2 present, the result is (3, 3, 3). If
            ' every grey from 2 to 255 is present, (1, 1, 1) is returned.
            If colourUsed(250, 250, 250) = True Then
                For t As Int32 = 2 To 255
                    If colourUsed(t, t, t) = False Then
                        unusedGrey = Color.FromArgb(255, t, t, t)
                        Exit For
                    End If
                Next
            End If
        Catch
        End Try

        ' Erase drops the reference to the 16 MB table as soon as the scan is done.
        Erase colourUsed

        Return unusedGrey

    End Function

    ''' <summary>
    ''' image = Uma imagem tipo Bitmap
    ''' colour = Cor procurada
    ''' Retorno = Boolean se existe ou não a cor na imagem
    ''' </summary>
    ''' <param name="image"></param>
    ''' <param name="colour"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ContainsColour(ByVal image As Bitmap, ByRef colour As Color) As Boolean
        '################################################################################
        '# Procura uma cor em uma imagem tipo Bitmap ( Sim ou Não )
        '################################################################################
        '
        For x As Int32 = 0 To image.Width - 1
            For y As Int32 = 0 To image.Height - 1
                ' System.Drawing colour equality also compares whether a colour is named. Build
                ' the searched colour with Color.FromArgb, as FindUnusedGreyColour does. A named
                ' colour such as Color.Black never equals a GetPixel result, even with the same
                ' ARGB.
                If image.GetPixel(x, y) = colour Then
                    Return True
                End If
            Next
        Next

        Return False

    End Function

    ''' <summary>
    ''' Configurações de uma skin da régua
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure SkinSettings
        ''' <summary>
        ''' This is a value type, so copies do not share these fields. The two Image fields,
        ''' however, still point at the same bitmaps in every copy.
        ''' </summary>
        Friend SkinName As String
        Friend SkinEnabled As Boolean
        Friend LineLengthColour As Color
        Friend LineMeasuringColour As Color
        Friend LineMidpointColour As Color
        Friend LineThirdsColour As Color
        Friend LineGoldenRatioColour As Color
        Friend LineBoxesColour As Color
        Friend LineTicksAndSidesColour As Color
        Friend NumbersColour As Color
        Friend TransparencyColour As Color
        Friend Opacity As Single
        Friend Tiled As Boolean
        Friend HorizontalRotation As Integer
        Friend VerticalRotation As Integer
        Friend HorizontalBackground As Image
        Friend VerticalBackground As Image
        Friend BackgroundImageFileName As String
        ''' <summary>
        ''' The colour picker's magnified view and the colour picked from it.
        ''' </summary>
        Friend MagnifierImage As Image
        Friend PickedColour As Color

        ' The names the callers use for the fields above.
        Friend Property Name As String
            Get
                Return SkinName
            End Get
            Set(value As String)
                SkinName = value
            End Set
        End Property

        Friend ReadOnly Property TileBackground As Boolean
            Get
                Return Tiled
            End Get
        End Property

        Friend ReadOnly Property OpacityLevel As Single
            Get
                Return Opacity
            End Get
        End Property

        Friend ReadOnly Property KeyColour As Color
            Get
                Return TransparencyColour
            End Get
        End Property

        Friend ReadOnly Property BackColour As Color
            Get
                Return TransparencyColour
            End Get
        End Property

        Friend ReadOnly Property HorizontalImage As Image
            Get
                Return HorizontalBackground
            End Get
        End Property

        Friend ReadOnly Property BottomImage As Image
            Get
                Return HorizontalBackground
            End Get
        End Property

        Friend ReadOnly Property VerticalImage As Image
            Get
                Return VerticalBackground
            End Get
        End Property

        Friend ReadOnly Property RightImage As Image
            Get
                Return VerticalBackground
            End Get
        End Property

        Friend ReadOnly Property BorderColor As Color
            Get
                Return LineTicksAndSidesColour
            End Get
        End Property

        Friend ReadOnly Property TextColor As Color
            Get
                Return LineLengthColour
            End Get
        End Property

        Friend ReadOnly Property MarkerColor As Color
            Get
                Return LineMeasuringColour
            End Get
        End Property

        Friend ReadOnly Property CanvasColor As Color
            Get
                Return LineMidpointColour
            End Get
        End Property

        Friend ReadOnly Property GoldenColor As Color
            Get
                Return LineGoldenRatioColour
            End Get
        End Property

        Friend ReadOnly Property ThirdsColor As Color
            Get
                Return LineThirdsColour
            End Get
        End Property
    End Structure

End Module
