Imports System.Data.SqlClient 

Public Class SQLHelper
        ''' <summary>
        ''' The private constructor keeps the class from being created; every member is Shared.
        ''' </summary>
        Private Sub New()
        End Sub

        'this following functions are used when creating new data
        Public Shared Function SQLCreateShipToAddress() As String
            ' A parameter whose Value is Nothing counts as not supplied, so optional columns such
            ' as Address2 or Phone2 need DBNull.Value.
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "INSERT INTO ShipToAddress " & _
                          "(Name, Address1, Address2, City, State, Zip, Phone1, Phone2, GlobalLocNo, DandBNo ) " & _
                      "VALUES " & _
                          "(@shpName, @shpAddr1, @shpAddr2, @shpCity, @shpState, @shpZip, @shpPhone1, @shpPhone2, @shpGlobalLocNo, @shpDandBNo)"

            Return tempSQL
        End Function

        Public Shared Function SQLCreateShipFromAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,


            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "INSERT INTO ShipFromAddress (Name, Address1, Address2, City, State, " & _
                    "Zip, Phone1, Phone2, GlobalLocNo, DandBNo, ManufacturerNo) VALUES " & _
                "(@shpName, @shpAddr1, @shpAddr2, @shpCity, @shpState, @shpZip, " & _
                "@shpPhone1, @shpPhone2, @shpGlobalLocNo, @shpDandBNo, @shpManufacturerNo)"
            Return tempSQL
        End Function

        ''' <summary>
        ''' ShipToAdd, ShipFromAdd and Carrier hold address ids. SQLGetLabelDetailsByLabelId
        ''' inner-joins on all three, so a label whose ids match no row is not returned there.
        ''' </summary>
        Public Shared Function SQLCreateLabelMaster() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "INSERT INTO Label_master " & _
                          "(Name, ShipToAdd, ShipFromAdd, Carrier, UCC_Cd ) " & _
                      "VALUES " & _
                          "(@labelName, @shpToAddr, @shpFromAddr, @labelCarrier, @labelUccCd)"

            Return tempSQL
        End Function

        Public Shared Function SQLCreateCarrierAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "INSERT INTO CarrierAddress " & _
                          "(Name, Address1, Address2, City, State, Zip, Phone1, Phone2, SCAC) " & _
                      "VALUES " & _
                          "(@carrierName, @carrierAddr1, @carrierAddr2, @carrierCity, @carrierState, @carrierZip, @carrierPhone1, @carrierPhone2, @carrierSCAC)"


            Return tempSQL
        End Function

        Public Shared Function SQLCreateProductCatalog() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "INSERT INTO Product_Catalog " & _
                          "(Name, [Desc], UPC_Code, UnitOfMeasure, Quantity, MfrItmNo, ShipInstr) " & _
                      "VALUES " & _
                          "(@productName, @productDesc, @productUPCCode, @productUnitOfMeasure, @productQty, @productItmNo, @productShpIntstr)"
            Return tempSQL
        End Function

        ''' <summary>
        ''' Label_Master_Id and Product_Catalog_Id link each item to a label and a product, so both
        ''' must be set for the item to be tied to them.
        ''' </summary>
        Public Shared Function SQLCreateLabelItem() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "INSERT INTO Label_Item " & _
                          "(Label_Master_Id, Product_Catalog_Id, PO, BOL, TrackNo, Weight, Size, Shipping_Type, SSCC, GTIN) " & _
                      "VALUES " & _
                          "(@labelMstId, @labelPCId, @labelPO, @labelBOL, @labelTrackNo, @labelWt, @labelSz, @labelShpType, @labelSSCC, @labelGTIN)"

            Return tempSQL
        End Function


        ' this following functions are used when modifying existing data
        Public Shared Function SQLModifyProductCatalog() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "UPDATE Product_Catalog " & _
                          "SET Name = @productName, [Desc] = @productDesc, " & _
                               "UPC_Code = @productUPCCode, UnitOfMeasure = @productUnitOfMeasure, " & _
                               "Quantity = @productQty, MfrItmNo = @productItmNo, " & _
                               "ShipInstr = @productShpIntstr " & _
                      "WHERE Product_Catalog_Id = @productId"

            Return tempSQL
        End Function
        ''' <summary>
        ''' The WHERE fragment starts with its own space because the SET list above ends without a
        ''' comma.
        ''' </summary>
        Public Shared Function SQLModifyCarrierAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "UPDATE CarrierAddress " & _
                          "SET Name = @carrierName, " & _
                               "Address1 = @carrierAddr1, " & _
                               "Address2 = @carrierAddr2, " & _
                               "City = @carrierCity, " & _
                               "State = @carrierState, " & _
                               "Zip = @carrierZip, " & _
                               "Phone1 = @carrierPhone1, " & _
                               "Phone2 = @carrierPhone2, " & _
                               "SCAC = @carrierSCAC " & _
                      " WHERE Carrier_Address_Id = @carrierId"
            Return tempSQL
        End Function
        Public Shared Function SQLModifyShipFromAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "UPDATE ShipFromAddress " & _
                          "SET Name = @shpName, " & _
                               "Address1 = @shpAddr1, " & _
                               "Address2 = @shpAddr2, " & _
                               "City = @shpCity, " & _
                               "State = @shpState, " & _
                               "Zip = @shpZip, " & _
                               "Phone1 = @shpPhone1, " & _
                               "Phone2 = @shpPhone2, " & _
                               "GlobalLocNo = @shpGlobalLocNo, " & _
                               "DandBNo = @shpDandBNo, " & _
                               "ManufacturerNo = @shpManufacturerNo " & _
                      "WHERE Ship_From_Id = @shpFromId"
            Return tempSQL
        End Function

        Public Shared Function SQLModifyShipToAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "UPDATE ShipToAddress " & _
                          "SET Name = @shpName, " & _
                               "Address1 = @shpAddr1, " & _
                               "Address2 = @shpAddr2, " & _
                               "City = @shpCity, " & _
                               "State = @shpState, " & _
                               "Zip = @shpZip, " & _
                               "Phone1 = @shpPhone1, " & _
                               "Phone2 = @shpPhone2, " & _
                               "GlobalLocNo = @shpGlobalLocNo, " & _
                               "DandBNo = @shpDandBNo " & _
                      " WHERE Ship_To_Id = @shpToId"
            Return tempSQL
        End Function

        Public Shared Function SQLDeleteProductCatalog() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "DELETE FROM Product_Catalog " & _
                      "WHERE Product_Catalog_Id = @productId"
            Return tempSQL
        End Function
        ''' <summary>
        ''' Label_master rows that still point at a deleted address drop out of
        ''' SQLGetLabelDetailsByLabelId, which uses inner joins.
        ''' </summary>
        Public Shared Function SQLDeleteShipToAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "DELETE FROM ShipToAddress " & _
                      "WHERE Ship_To_Id = @shpToId"
            Return tempSQL
        End Function
        Public Shared Function SQLDeleteShipFromAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "DELETE FROM ShipFromAddress " & _
                      "WHERE Ship_From_Id = @shpFromId"
            Return tempSQL
        End Function
        Public Shared Function SQLDeleteCarrierAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "DELETE FROM CarrierAddress " & _
                      "WHERE Carrier_Address_Id = @carrierId"
            Return tempSQL
        End Function

        Public Shared Function SQLGetShipToAddress() As String
            Dim tempSQL As String
            ' ISNULL returns an empty string for the optional Address2, Phone2 and DandBNo
            ' columns, so readers can take them as String. All other columns come back as stored
            ' and may be DBNull.
            tempSQL = "SELECT Ship_To_Id, Name, Address1, ISNULL(Address2,'') " & _
                    "AS Address2, City, State, Zip, Phone1, ISNULL(Phone2,'') AS Phone2, " & _
                    "GlobalLocNo, ISNULL(DandBNo,'') AS DandBNo FROM ShipToAddress"
            Return tempSQL
        End Function

        Public Shared Function SQLGetShipFromAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "SELECT Ship_From_Id, Name, Address1, ISNULL(Address2,'') " & _
                  "AS Address2, City, State, Zip, Phone1, ISNULL(Phone2,'') " & _
                  "AS Phone2, GlobalLocNo, ISNULL(DandBNo,'') " & _
                  "AS DandBNo, ManufacturerNo FROM ShipFromAddress"
            Return tempSQL
        End Function

        ''' <summary>
        ''' Only Address2 and Phone2 are wrapped here; a NULL in any other column reaches the caller
        ''' as DBNull.
        ''' </summary>
        Public Shared Function SQLGetCarrierAddress() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "SELECT Carrier_Address_Id, Name, Address1, ISNULL(Address2,'') " & _
                    "AS Address2, City, State, Zip, Phone1, ISNULL(Phone2,'') " & _
                    "AS Phone2, SCAC FROM CarrierAddress"

            Return tempSQL
        End Function

        ''' <summary>
        ''' No column is wrapped in ISNULL, so any NULL column value reaches the caller as DBNull.
        ''' </summary>
        Public Shared Function SQLGetProductCatalog() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "SELECT Product_Catalog_Id, Name, [Desc], " & _
                  "UPC_Code, UnitOfMeasure, Quantity, MfrItmNo, " & _
                  "ShipInstr FROM Product_Catalog"
            Return tempSQL

        End Function

        Public Shared Function SQLGetLabel() As String
            Dim tempSQL As String
            ' tempSQL is used so that the code line won't have to be too long,
            ' after I would change the code to the StringBuilder instead the
            ' String for saving resource

            tempSQL = "SELECT Label_Master_Id, Name, ShipToAdd, " & _
                "ShipFromAdd, Carrier, UCC_Cd FROM Label_master"
            Return tempSQL

        End Function


        Public Shared Function SQLGetLabelDetailsByLabelId() As String
            Dim tempSQL As String

            ' The nested join puts the CarrierAddress ON clause after the other two joins, so it
            ' applies to their combined result. Moving ON clauses changes which tables they bind
            ' to. A label missing any of the three addresses yields no row.
            tempSQL = "SELECT ShipToAddress.Ship_To_Id, ShipToAddress.Name AS ShipToName, " & _
                         "ShipFromAddress.Ship_From_Id, ShipFromAddress.Name AS ShipFromName, " & _
                    "CarrierAddress.Carrier_Address_Id, CarrierAddress.Name AS CarrierName, " & _
                     "Label_master.UCC_Cd FROM CarrierAddress INNER JOIN " & _
                      "Label_master INNER JOIN ShipToAddress ON " & _
                      "Label_master.ShipToAdd = ShipToAddress.Ship_To_Id INNER JOIN ShipFromAddress ON " & _
                      "Label_master.ShipFromAdd = ShipFromAddress.Ship_From_Id ON " & _
                      "CarrierAddress.Carrier_Address_Id = Label_master.Carrier WHERE " & _
                      "Label_master.Label_Master_Id = @labelMasterId"

            Return tempSQL
        End Function


End Class
