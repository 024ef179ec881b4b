''' <summary>
''' Packets, message formatting, flags, keys and the settings cipher of the library.
''' </summary>
<TestFixture>
Public Class CoreTests

    <Test>
    Public Sub SerializeThenDeserializeKeepsTheFields()
        Dim dp As New Commands.DataPacket With {.Command = "M", .Data1 = "ab", .Data2 = "c", .Data3 = "d"}
        ' With count 3, SerializePacket writes the command followed by Data1 to Data3 joined by
        ' "<D<", with no separator after the command: "M" & "ab" & "<D<c" & "<D<d".
        Dim text = Func.SerializePacket(dp, 3)
        Assert.AreEqual("Mab<D<c<D<d", text)
        ' The first character is read back as the command; fields the text does not reach stay
        ' Nothing.
        Dim back = Func.DeserializePacket(text)
        Assert.AreEqual("M", back.Command)
        Assert.AreEqual("ab", back.Data1)
        Assert.AreEqual("d", back.Data3)
        Assert.IsNull(back.Data4)
    End Sub

    <Test>
    Public Sub DeserializeReadsSixteenFieldsAndIgnoresTheRest()
        ' Range(2, 17) gives f2 to f18, so the text holds 18 fields; Data16 gets f16, and f17 and
        ' f18 are dropped.
        Dim parts = Enumerable.Range(2, 17).Select(Function(i) "f" & i)
        Dim back = Func.DeserializePacket("Xf1<D<" & String.Join("<D<", parts))
        Assert.AreEqual("f1", back.Data1)
        Assert.AreEqual("f16", back.Data16)
    End Sub

    <Test>
    Public Sub ReplaceDataEscapesBeforeSplitting()
        ' "^" becomes ">Z>", "<D<" becomes "^" and ";" becomes ">H>". The caret escape must come
        ' first, or the carets made from "<D<" would be escaped too.
        Assert.AreEqual("a>Z>b^c>H>", Func.ReplaceData("a^b<D<c;"))
        ' After escaping, the former "<D<" separators are carets that DeserializePacketWithoutCmd
        ' still splits on, so both fields come back.
        Dim back = Func.DeserializePacketWithoutCmd(Func.ReplaceData(Func.SerializePacket(New Commands.DataPacket With {.Data1 = "tok", .Data2 = "x"}, 2)))
        Assert.AreEqual("tok", back.Data1)
        Assert.AreEqual("x", back.Data2)
    End Sub

    <Test>
    Public Sub GetFlagByModeAndDestination()
        ' The flag depends on the mode and, for Chat, on whether the destination's prefix before
        ' "_" equals LINKSERVERID.
        Assert.AreEqual(5, Func.GetFlag("", Commands.LS_MODE.NoOperation))
        Assert.AreEqual(6, Func.GetFlag("", Commands.LS_MODE.ChangePersonalStatus))
        Assert.AreEqual(17, Func.GetFlag("", Commands.LS_MODE.OfflineMail))
        Assert.AreEqual(12, Func.GetFlag(modCommon.LINKSERVERID & "_42", Commands.LS_MODE.Chat))
        Assert.AreEqual(2, Func.GetFlag((modCommon.LINKSERVERID + 1) & "_42", Commands.LS_MODE.Chat))
    End Sub

    <Test>
    Public Sub LSFormatBuildsTerminatedPackets()
        ' Each packet starts with a one-character code and ends with ";"; ChangeStatus sends
        ' "Busy" as "B", and group-chat text is escaped as in ReplaceData.
        Assert.AreEqual(Chr(1) & "hello^7_3;", FormatMessage.LSFormat("7_3", "", Commands.LS_MODE.Chat, "hello", ""))
        Assert.AreEqual(Chr(6) & "7_3^B;", FormatMessage.LSFormat("7_3", "", Commands.LS_MODE.ChangeStatus, "Busy", ""))
        Assert.AreEqual(Chr(6) & "7_3^at lunch^C;", FormatMessage.LSFormat("7_3", "", Commands.LS_MODE.ChangePersonalStatus, "at lunch", ""))
        Assert.AreEqual(Chr(58) & "a>H>b^7_3^g1;", FormatMessage.LSFormat("7_3", "", Commands.LS_MODE.GroupChat, "a;b", "g1"))
        Assert.AreEqual("y;", FormatMessage.LSFormat("7_3", "", Commands.LS_MODE.NoOperation, "", ""))
    End Sub

    <Test>
    Public Sub KeysRoundTripOnlyUnderTheirOwnKey()
        Dim token = MobiFunc.Encrypt("OM^1^42^101010^1", "TOKEN_KEY_PLACEHOLDER")
        Assert.AreEqual("OM^1^42^101010^1", MobiFunc.Decrypt(token, "TOKEN_KEY_PLACEHOLDER"))
        ' Decrypting with a different key must not give back the plain text.
        Assert.AreNotEqual("OM^1^42^101010^1", MobiFunc.Decrypt(token, "USER_KEY_PLACEHOLDER"))
        Dim packed = New Packet("k", "0123456789abcdef").Pack("data")
        ' A separate Packet built from the same two arguments unpacks what the first one packed.
        Assert.AreEqual("data", Func.BytesToString(New Packet("k", "0123456789abcdef").UnPack(packed)))
    End Sub

    <Test>
    Public Sub SettingsCipherRoundTrip()
        Dim enc = modSettingEnc.EncryptStr("secret", "OM")
        Assert.AreNotEqual("secret", enc)
        Assert.AreEqual("secret", modSettingEnc.DecryptStr(enc, "OM"))
        Assert.AreNotEqual("secret", modSettingEnc.DecryptStr(enc, "XY"))
        ' GenerateUniqueNumber ignores surrounding spaces and letter case.
        Assert.AreEqual(modSettingEnc.GenerateUniqueNumber("Tokyo"), modSettingEnc.GenerateUniqueNumber(" tokyo "))
        Assert.AreNotEqual(modSettingEnc.GenerateUniqueNumber("Tokyo"), modSettingEnc.GenerateUniqueNumber("Osaka"))
    End Sub

    <Test>
    Public Sub WriteLogThrowsNothingWhenItsFolderCanNotBeMade()
        Dim saved = modCommon.CURDIRPATH
        ' GetTempFileName creates a real file, so a "logs" path under it can never become a
        ' folder.
        Dim blocker = Path.GetTempFileName()
        Try
            ' One line is first logged under the real path before the path is blocked.
            Func.WriteLog("a first line")
            modCommon.CURDIRPATH = Path.Combine(blocker, "logs")
            Assert.DoesNotThrow(Sub() Func.WriteLog("no folder"))
        Finally
            ' Restored in Finally so that later tests log to the real folder even if the assertion
            ' fails.
            modCommon.CURDIRPATH = saved
            File.Delete(blocker)
        End Try
    End Sub

    <Test>
    Public Sub AnUnreadableOptionsFileIsNotOverwritten()
        OpenOptions()
        Dim saved = ConfigOpt.ConfigFileName
        Dim broken = Path.GetTempFileName()
        ' The unclosed element makes the file unreadable as XML.
        File.WriteAllText(broken, "<ConfigOpt><ConfigValues Name=""A"" Value=""1"" /><unclosed")
        Try
            ConfigOpt.Initialize(broken)
            ConfigOpt.SetOption("B", "2")
            ' Store refuses with an IOException instead of replacing the unreadable file, whose
            ' original text is still intact.
            Assert.Throws(Of IOException)(Sub() ConfigOpt.Store())
            StringAssert.EndsWith("<unclosed", File.ReadAllText(broken))
        Finally
            ' The tests' own options file is reopened whatever happened above.
            ConfigOpt.Initialize(saved)
            File.Delete(broken)
        End Try
    End Sub

    <Test>
    Public Sub ExceptionMessages()
        Assert.AreEqual("Invalid Authentication", New LSProException(LSProException.ErrorCode.InvalidAuthentication).Message)
        Assert.AreEqual("Invalid Group Name.", New LSProException(LSProException.CreateUserStatus.InvalidGroupName).Message)
        StringAssert.StartsWith("Username already exists", New LSProException(LSProException.CreateUserStatus.DuplicateUserName).Message)
    End Sub

End Class
