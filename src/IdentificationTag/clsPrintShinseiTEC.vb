' Builds an item-tag label for two printer command languages and sends it through send methods
' inherited from clsPrint, taking the field values from m_objData. clsPrintShinsei sends text
' statements bracketed by JOB/START and END/JOBE, and each TEXT or QRC statement is followed by
' its string through CommandText. clsPrintTEC sends commands that start with ESC and end with LF
' and NUL; fixed parts go as strings, and label contents go as Shift_JIS bytes built by
' ChangeSJIS_ByteCode. Both draw a frame and grid and place fixed captions beside the product
' code, maker name, product name, quantity and comment. Both add a two-dimensional code holding a
' comma-joined summary, then return 0, or return 1 after logging through the shared message and
' log objects.
Option Explicit On 

Imports System.Text
Imports System.Threading

Namespace IdentificationTag

#Region "昭和精機"
    ''' <summary>
    ''' 印刷クラス（昭和精機専用）
    ''' </summary>
    Public Class clsPrintShinsei
        Inherits clsPrint

        ''' <summary>
        ''' 印刷処理
        ''' </summary>
        ''' <returns>0:正常、1:異常</returns>
        Public Function PrintExecute(ByRef objMsg As clsMsg) As Integer
            Try
                Dim strPrintData As String

                ' Joins product code, quantity, arrival date and comment with commas and no
                ' quoting, so CompanyNo "A1", Amount 5, ArrivalDate "D" and Comment "C" give
                ' "A1,5,D,C"; this string becomes the data of the QRC statement further down.
                strPrintData = m_objData.CompanyNo & "," & m_objData.Amount.ToString & "," & m_objData.ArrivalDate & "," & m_objData.Comment

                ' Pauses the calling thread 10 ms before the first command; with the 500 ms pause
                ' at the end, each call blocks the caller for at least 510 ms.
                Thread.Sleep(10)

                ''プリント開始
                Command("JOB")

                'プリント設定
                Command("DEF DK=14,MD=1,PW=384,PH=608,HI=13")

                ''MD=ラベルの発行位置合わせ調整を行うコマンド

                'START文
                Command("START")

                'FONT文
                Command("FONT TP=7,WG=36,LG=36,CS=2")

                'TEXT文
                Command("TEXT X=138,Y=10,L=1")
                ' Title string for the TEXT statement just sent, and the only text sent before the
                ' second FONT statement.
                CommandText("現品票")

                'RECT文
                Command("RECT SX=0,SY=50,EX=384,EY=500,WD=5")

                'LINE文
                Command("LINE SX=0,SY=90,EX=384,EY=90,WD=3")
                ' Horizontal rules at Y 90, 130, 210, 250 and 330 run the full 384 width of the
                ' frame and split it into bands; the captions below sit at Y 58, 98, 138, 218 and
                ' 258, one per band.
                Command("LINE SX=0,SY=130,EX=384,EY=130,WD=3")
                Command("LINE SX=0,SY=210,EX=384,EY=210,WD=3")
                Command("LINE SX=0,SY=250,EX=384,EY=250,WD=3")
                Command("LINE SX=0,SY=330,EX=384,EY=330,WD=3")
                ' This rule spans only X 204 to 384, dividing the right-hand part under Y 330 into
                ' a strip from 330 to 380 for the inspection caption and an area below it.
                Command("LINE SX=204,SY=380,EX=384,EY=380,WD=3")
                ' Vertical rules at X 150 separate caption and value columns only in the 50 to 130
                ' and 210 to 250 bands; the product name and comment bands have no divider, so
                ' their values go on a second line.
                Command("LINE SX=150,SY=50,EX=150,EY=130,WD=3")
                Command("LINE SX=150,SY=210,EX=150,EY=250,WD=3")
                ' X 204 splits the bottom band from Y 330 down to the frame edge at 500; the left
                ' part holds the code placed at X 43, Y 352, and X 294 further divides the right
                ' part below Y 380.
                Command("LINE SX=204,SY=330,EX=204,EY=500,WD=3")
                Command("LINE SX=294,SY=380,EX=294,EY=500,WD=3")

                'FONT文
                Command("FONT TP=4,WG=12,LG=12")

                'TEXT文
                Command("TEXT X=10,Y=58,L=1")
                ' Caption and value share a Y coordinate, with values starting at X 160 just right
                ' of the X 150 divider; each TEXT statement is followed directly by its string, so
                ' a pair must not be split or reordered.
                CommandText("商品コード")
                Command("TEXT X=160,Y=58,L=1")
                CommandText(m_objData.CompanyNo)

                Command("TEXT X=10,Y=98,L=1")
                CommandText("メーカー")
                Command("TEXT X=160,Y=98,L=1")
                CommandText(m_objData.MakerName)

                Command("TEXT X=10,Y=138,L=1")
                CommandText("品名")
                ' Product name sits on its own line at Y 175 inside the 130 to 210 band, indented
                ' to X 40, since this band has no column divider.
                Command("TEXT X=40,Y=175,L=1")
                CommandText(m_objData.ProductName)

                Command("TEXT X=10,Y=218,L=1")
                CommandText("数量")
                Command("TEXT X=160,Y=218,L=1")
                CommandText(m_objData.Amount.ToString)

                Command("TEXT X=10,Y=258,L=1")
                CommandText("コメント")
                ' Comment is placed the same way as the product name, at Y 295 inside the 250 to
                ' 330 band.
                Command("TEXT X=40,Y=295,L=1")
                CommandText(m_objData.Comment)

                'QRC文
                Command("QRC X=43,Y=352")

                ' The summary built at the start is sent as the data of the QRC statement just
                ' above, in the same way as any other text.
                CommandText(strPrintData)

                Command("TEXT X=258,Y=345,L=1")
                CommandText("検品印")

                Command("TEXT X=60,Y=505,L=1")
                ' Printed at Y 505, below the frame, which ends at Y 500.
                CommandText("サンプル商事")

                ' END文
                Command("END")
                ' JOBE pairs with the JOB sent first, just as END pairs with START.
                Command("JOBE")

                ' Holds the caller for 500 ms after the last command before returning 0; success
                ' means only that every send call returned without throwing.
                Thread.Sleep(500)

                Return 0
            Catch ex As Exception

                ' Any exception from a send call or a field access lands here: objMsg receives the
                ' message for fixed id 03017 with the VB error number and description appended,
                ' and the text is logged under this class and method name before 1 is returned;
                ' commands already sent are not withdrawn.
                Call m_objMsgInfo.SearchMsg("03017", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsPrintShinsei", "PrintExecute", objMsg.Msg)

                Return 1
            End Try
        End Function
    End Class
#End Region

#Region "TEC"
    ''' <summary>
    ''' 印刷クラス（TEC専用）
    ''' </summary>
    Public Class clsPrintTEC
        Inherits clsPrint

        ''' <summary>
        ''' 印刷処理
        ''' </summary>
        ''' <returns>0:正常、1:異常</returns>
        Public Function PrintExecute(ByRef objMsg As clsMsg) As Integer
            Try
                Dim byteCommand() As Byte
                Dim strMessage As String
                Dim strPrintData As String

                ' Same comma-joined summary as in clsPrintShinsei; here it becomes the data of the
                ' RB01 command.
                strPrintData = m_objData.CompanyNo & "," & m_objData.Amount.ToString & "," & m_objData.ArrivalDate & "," & m_objData.Comment

                Thread.Sleep(10)

                ' Every command string here starts with ESC (&H1B) and ends with LF and NUL, added
                ' by hand because CommandNoCrLf receives the complete string; these three setup
                ' commands precede all drawing.
                CommandNoCrLf(ChrW(&H1B) + "M;A" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "D0400,0480,0400" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "C" + ControlChars.Lf + ControlChars.NullChar)

                'ケース
                CommandNoCrLf(ChrW(&H1B) + "LC;0030,0050,0450,0330,1,1" + ControlChars.Lf + ControlChars.NullChar)
                ' The first LC command spans (30,50) to (450,330) and ends in 1,1, while the rest
                ' end in 0,1 and lie inside it; they form rules at Y 80, 110, 160, 190, 240 and
                ' 270 and at X 170, 250 and 350, on the same cell plan as the clsPrintShinsei
                ' label.
                CommandNoCrLf(ChrW(&H1B) + "LC;0030,0080,0450,0080,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0030,0110,0450,0110,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0030,0160,0450,0160,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0030,0190,0450,0190,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0030,0240,0450,0240,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0250,0270,0450,0270,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0170,0050,0170,0110,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0170,0160,0170,0190,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0250,0240,0250,0330,0,1" + ControlChars.Lf + ControlChars.NullChar)
                CommandNoCrLf(ChrW(&H1B) + "LC;0350,0270,0350,0330,0,1" + ControlChars.Lf + ControlChars.NullChar)

                'データ登録
                CommandNoCrLf(ChrW(&H1B) + "PC001;0190,0040,1,1,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                ' Each PCnnn format command is followed by data under the same number, RCnnn, and
                ' that number is the only link between them, so a new field needs an unused number
                ' in both; the data goes through ChangeSJIS_ByteCode and is sent as raw bytes with
                ' CommandByte.
                strMessage = "RC001;現品票"
                ' ChangeSJIS_ByteCode assigns a new array to byteCommand by reference, so the
                ' bytes sent are the encoded ones; a Japanese character takes two bytes in
                ' Shift_JIS, so the length can exceed strMessage.Length.
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                ' Captions pass 05,05 where the title's PC001 passes 1,1; the caption Y values 75,
                ' 105, 135, 185 and 215 fall between the LC rules drawn above.
                CommandNoCrLf(ChrW(&H1B) + "PC002;0040,0075,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC002;商品コード"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC003;0040,0105,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC003;メーカー"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC004;0040,0135,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC004;品名"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC005;0040,0185,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC005;数　　量"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC006;0040,0215,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC006;コメント"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC007;0320,0265,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC007;検品印"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC008;0150,0360,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC008;サンプル商事"
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC009;0180,0075,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                ' Values from m_objData use PC009 to PC013 and sit at X 180 beside their captions,
                ' or at X 110 on the line below for product name and comment; characters Shift_JIS
                ' cannot represent are replaced by the encoder instead of raising an error.
                strMessage = "RC009;" + m_objData.CompanyNo
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC010;0180,0105,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC010;" + m_objData.MakerName
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC011;0110,0155,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC011;" + m_objData.ProductName
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC012;0180,0185,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC012;" + m_objData.Amount.ToString
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                CommandNoCrLf(ChrW(&H1B) + "PC013;0110,0235,05,05,W,00,B" + ControlChars.Lf + ControlChars.NullChar)
                strMessage = "RC013;" + m_objData.Comment
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)

                '二次元バーコード
                CommandNoCrLf(ChrW(&H1B) + "XB01;0110,0250,T,M,02,A,0" + ControlChars.Lf + ControlChars.NullChar)
                ' The two-dimensional code is defined by XB01 and filled by RB01 with the summary,
                ' numbered in the same way as the PC and RC pairs.
                strMessage = "RB01;" + strPrintData
                ReDim byteCommand(strMessage.Length)
                ChangeSJIS_ByteCode(strMessage, byteCommand)
                CommandByte(byteCommand)


                'プリント実行
                CommandNoCrLf(ChrW(&H1B) + "XS;I,0001,0002C1010" + ControlChars.Lf + ControlChars.NullChar)

                ' Holds the caller for 500 ms after the print command before returning 0.
                Thread.Sleep(500)

                Return 0
            Catch ex As Exception

                ' Same error handling as clsPrintShinsei, with message id 03017 and this class
                ' name written to the log.
                Call m_objMsgInfo.SearchMsg("03017", objMsg)
                objMsg.Msg += Err.Number & "：" & Err.Description

                Call m_objCommon.WriteErrLog("clsPrintTEC", "PrintExecute", objMsg.Msg)

                Return 1
            End Try
        End Function

        ''' <summary>
        ''' ストリングバイト変換
        ''' </summary>
        ''' <param name="strCommand">設定値</param>
        ''' <param name="byteCommand">戻り値</param>
        Private Function ChangeSJIS_ByteCode(ByVal strCommand As String, ByRef byteCommand() As Byte) As Integer
            Try
                Dim objSJIS As System.Text.Encoding
                ' Shift_JIS is looked up by name on each call; if the lookup or the encoding
                ' throws, the function returns 1 and byteCommand keeps the array the caller passed
                ' in.
                objSJIS = System.Text.Encoding.GetEncoding("Shift_JIS")
                ' For "RC001;X" the result is byte &H1B, then the Shift_JIS bytes of the text,
                ' then &H0A and &H00, the same framing that the string commands carry.
                byteCommand = objSJIS.GetBytes(ChrW(&H1B) + strCommand + ControlChars.Lf + ControlChars.NullChar)
                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End Function
    End Class
#End Region
End Namespace
