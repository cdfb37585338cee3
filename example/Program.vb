' The part of a COM client that hosts BririTra: it creates the class by its ProgId and calls it
' late-bound, printing what comes back.
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim obj As Object = CreateObject("BririTra.BririTra")
        Select Case If(args.Length > 0, args(0), "")
            Case "DisplayMessage"
                obj.DisplayMessage()
            Case "GetLatestPatch"
                Console.WriteLine(obj.GetLatestPatch(args(1)))
            Case "insertRecord"
                Console.WriteLine(obj.insertRecord(args(1), args(2), args(3), args(4), args(5), args(6)))
            Case Else
                Console.Error.WriteLine("usage: Example DisplayMessage | GetLatestPatch <product> | insertRecord <AlvavioSno> <GoldMineUsername> <Fullname> <GoldMineSno> <OpenMode> <Product>")
                Return 2
        End Select
        Return 0
    End Function

End Module
