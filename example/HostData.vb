Imports CentralHandlerLibrary

''' <summary>
''' The host's part: a central handler whose database holds a few parameters, images (small PNGs
''' drawn here) and the "not specified" question, with the images menu registered.
''' </summary>
Public Module HostData
    ''' <summary>
    ''' Each call builds a fresh handler and fills its DatabaseObject.Tables with three tables. The
    ''' parameter, listing and message lookups read these table and column names as written, so the
    ''' names here have to match theirs.
    ''' </summary>
    Public Function NewHandler() As Handler
        Dim chlHandler As New Handler
        Dim dseTables As DataSet = chlHandler.DatabaseObject.Tables
        Dim dtbParams As DataTable = dseTables.Tables.Add("Parameters")
        dtbParams.Columns.Add("ParamName")
        dtbParams.Columns.Add("ID", GetType(Long))
        dtbParams.Columns.Add("Code")
        dtbParams.Columns.Add("Description")
        dtbParams.Columns.Add("NumField1", GetType(Double))
        dtbParams.Columns.Add("ImageID", GetType(Long))
        dtbParams.Columns.Add("Region")
        ' Four Colour rows and one Size row. Only Green links to an image, through ImageID 10,
        ' which is IMG10 in the Images table.
        dtbParams.Rows.Add("Colour", 1, "RED", "Red", 1.5, 0, "N")
        dtbParams.Rows.Add("Colour", 2, "GRN", "Green", 2, 10, "S")
        dtbParams.Rows.Add("Colour", 3, "GREY", "Grey", 3, 0, "N")
        dtbParams.Rows.Add("Colour", 4, "BLU", "Blue", 4, 0, "S")
        dtbParams.Rows.Add("Size", 5, "BLK", "Big", 5, 0, "N")
        Dim dtbImages As DataTable = dseTables.Tables.Add("Images")
        dtbImages.Columns.Add("ID", GetType(Long))
        dtbImages.Columns.Add("Code")
        dtbImages.Columns.Add("Description")
        dtbImages.Columns.Add("NumericValue", GetType(Double))
        dtbImages.Columns.Add("Category")
        dtbImages.Columns.Add("Kind")
        dtbImages.Columns.Add("ImageContent", GetType(Byte()))
        ' Two codes start with IMG and one with PIC, and Category A holds IDs 10 and 12, so code
        ' prefixes and search fields each match a different number of rows.
        dtbImages.Rows.Add(10, "IMG10", "Ten", 10.5, "A", "photo", Png(Color.Red))
        dtbImages.Rows.Add(11, "IMG11", "Eleven", 11, "B", "photo", Png(Color.Green))
        dtbImages.Rows.Add(12, "PIC12", "Twelve", 12, "A", "icon", Png(Color.Blue))
        Dim dtbMessages As DataTable = dseTables.Tables.Add("Messages")
        dtbMessages.Columns.Add("Code")
        dtbMessages.Columns.Add("MessageText")
        ' MLMsg_Handler passes this text through String.Format, so a literal brace in it would
        ' have to be doubled.
        dtbMessages.Rows.Add("stdNSCheckBoxValueChanged", "Mark as not specified and clear the entry?")
        chlHandler.ApplicationObject.RegisterMenu("mnuImages_ListBox", "Images", "Category", "Kind")
        Return chlHandler
    End Function

    ''' <summary>
    ''' Draws an 8 by 8 bitmap in one colour and returns it as PNG bytes; the array is taken before
    ''' the stream is disposed.
    ''' </summary>
    Private Function Png(ByVal clrFill As Color) As Byte()
        Using bmpImage As New Bitmap(8, 8), stmPng As New IO.MemoryStream
            Using grpImage As Graphics = Graphics.FromImage(bmpImage)
                grpImage.Clear(clrFill)
            End Using
            bmpImage.Save(stmPng, Imaging.ImageFormat.Png)
            Return stmPng.ToArray()
        End Using
    End Function
End Module
