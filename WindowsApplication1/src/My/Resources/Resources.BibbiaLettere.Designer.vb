Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property _1187() As String
            Get
                Return ResourceManager.GetString("_1187", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1188() As String
            Get
                Return ResourceManager.GetString("_1188", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1189() As String
            Get
                Return ResourceManager.GetString("_1189", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1190() As String
            Get
                Return ResourceManager.GetString("_1190", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1191() As String
            Get
                Return ResourceManager.GetString("_1191", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1192() As String
            Get
                Return ResourceManager.GetString("_1192", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1193() As String
            Get
                Return ResourceManager.GetString("_1193", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1194() As String
            Get
                Return ResourceManager.GetString("_1194", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1195() As String
            Get
                Return ResourceManager.GetString("_1195", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1196() As String
            Get
                Return ResourceManager.GetString("_1196", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1197() As String
            Get
                Return ResourceManager.GetString("_1197", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1198() As String
            Get
                Return ResourceManager.GetString("_1198", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1199() As String
            Get
                Return ResourceManager.GetString("_1199", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1200() As String
            Get
                Return ResourceManager.GetString("_1200", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1201() As String
            Get
                Return ResourceManager.GetString("_1201", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1202() As String
            Get
                Return ResourceManager.GetString("_1202", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1203() As String
            Get
                Return ResourceManager.GetString("_1203", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1204() As String
            Get
                Return ResourceManager.GetString("_1204", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1205() As String
            Get
                Return ResourceManager.GetString("_1205", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1206() As String
            Get
                Return ResourceManager.GetString("_1206", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1207() As String
            Get
                Return ResourceManager.GetString("_1207", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1208() As String
            Get
                Return ResourceManager.GetString("_1208", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1209() As String
            Get
                Return ResourceManager.GetString("_1209", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1210() As String
            Get
                Return ResourceManager.GetString("_1210", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1211() As String
            Get
                Return ResourceManager.GetString("_1211", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1212() As String
            Get
                Return ResourceManager.GetString("_1212", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1213() As String
            Get
                Return ResourceManager.GetString("_1213", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1214() As String
            Get
                Return ResourceManager.GetString("_1214", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1215() As String
            Get
                Return ResourceManager.GetString("_1215", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1216() As String
            Get
                Return ResourceManager.GetString("_1216", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1217() As String
            Get
                Return ResourceManager.GetString("_1217", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1218() As String
            Get
                Return ResourceManager.GetString("_1218", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1219() As String
            Get
                Return ResourceManager.GetString("_1219", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1220() As String
            Get
                Return ResourceManager.GetString("_1220", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1221() As String
            Get
                Return ResourceManager.GetString("_1221", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1222() As String
            Get
                Return ResourceManager.GetString("_1222", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1223() As String
            Get
                Return ResourceManager.GetString("_1223", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1224() As String
            Get
                Return ResourceManager.GetString("_1224", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1225() As String
            Get
                Return ResourceManager.GetString("_1225", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1226() As String
            Get
                Return ResourceManager.GetString("_1226", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1227() As String
            Get
                Return ResourceManager.GetString("_1227", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1228() As String
            Get
                Return ResourceManager.GetString("_1228", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1229() As String
            Get
                Return ResourceManager.GetString("_1229", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1230() As String
            Get
                Return ResourceManager.GetString("_1230", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1231() As String
            Get
                Return ResourceManager.GetString("_1231", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1232() As String
            Get
                Return ResourceManager.GetString("_1232", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1233() As String
            Get
                Return ResourceManager.GetString("_1233", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1234() As String
            Get
                Return ResourceManager.GetString("_1234", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1235() As String
            Get
                Return ResourceManager.GetString("_1235", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1236() As String
            Get
                Return ResourceManager.GetString("_1236", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1237() As String
            Get
                Return ResourceManager.GetString("_1237", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1238() As String
            Get
                Return ResourceManager.GetString("_1238", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1239() As String
            Get
                Return ResourceManager.GetString("_1239", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1240() As String
            Get
                Return ResourceManager.GetString("_1240", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1241() As String
            Get
                Return ResourceManager.GetString("_1241", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1242() As String
            Get
                Return ResourceManager.GetString("_1242", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1243() As String
            Get
                Return ResourceManager.GetString("_1243", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1244() As String
            Get
                Return ResourceManager.GetString("_1244", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1245() As String
            Get
                Return ResourceManager.GetString("_1245", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1246() As String
            Get
                Return ResourceManager.GetString("_1246", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1247() As String
            Get
                Return ResourceManager.GetString("_1247", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1248() As String
            Get
                Return ResourceManager.GetString("_1248", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1249() As String
            Get
                Return ResourceManager.GetString("_1249", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1250() As String
            Get
                Return ResourceManager.GetString("_1250", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1251() As String
            Get
                Return ResourceManager.GetString("_1251", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1252() As String
            Get
                Return ResourceManager.GetString("_1252", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1253() As String
            Get
                Return ResourceManager.GetString("_1253", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1254() As String
            Get
                Return ResourceManager.GetString("_1254", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1255() As String
            Get
                Return ResourceManager.GetString("_1255", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1256() As String
            Get
                Return ResourceManager.GetString("_1256", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1257() As String
            Get
                Return ResourceManager.GetString("_1257", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1258() As String
            Get
                Return ResourceManager.GetString("_1258", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1259() As String
            Get
                Return ResourceManager.GetString("_1259", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1260() As String
            Get
                Return ResourceManager.GetString("_1260", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1261() As String
            Get
                Return ResourceManager.GetString("_1261", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1262() As String
            Get
                Return ResourceManager.GetString("_1262", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1263() As String
            Get
                Return ResourceManager.GetString("_1263", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1264() As String
            Get
                Return ResourceManager.GetString("_1264", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1265() As String
            Get
                Return ResourceManager.GetString("_1265", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1266() As String
            Get
                Return ResourceManager.GetString("_1266", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1267() As String
            Get
                Return ResourceManager.GetString("_1267", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1268() As String
            Get
                Return ResourceManager.GetString("_1268", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1269() As String
            Get
                Return ResourceManager.GetString("_1269", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1270() As String
            Get
                Return ResourceManager.GetString("_1270", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1271() As String
            Get
                Return ResourceManager.GetString("_1271", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1272() As String
            Get
                Return ResourceManager.GetString("_1272", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1273() As String
            Get
                Return ResourceManager.GetString("_1273", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1274() As String
            Get
                Return ResourceManager.GetString("_1274", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1275() As String
            Get
                Return ResourceManager.GetString("_1275", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1276() As String
            Get
                Return ResourceManager.GetString("_1276", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1277() As String
            Get
                Return ResourceManager.GetString("_1277", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1278() As String
            Get
                Return ResourceManager.GetString("_1278", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1279() As String
            Get
                Return ResourceManager.GetString("_1279", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1280() As String
            Get
                Return ResourceManager.GetString("_1280", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1281() As String
            Get
                Return ResourceManager.GetString("_1281", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1282() As String
            Get
                Return ResourceManager.GetString("_1282", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1283() As String
            Get
                Return ResourceManager.GetString("_1283", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1284() As String
            Get
                Return ResourceManager.GetString("_1284", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1285() As String
            Get
                Return ResourceManager.GetString("_1285", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1286() As String
            Get
                Return ResourceManager.GetString("_1286", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1287() As String
            Get
                Return ResourceManager.GetString("_1287", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1288() As String
            Get
                Return ResourceManager.GetString("_1288", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1289() As String
            Get
                Return ResourceManager.GetString("_1289", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1290() As String
            Get
                Return ResourceManager.GetString("_1290", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1291() As String
            Get
                Return ResourceManager.GetString("_1291", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1292() As String
            Get
                Return ResourceManager.GetString("_1292", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1293() As String
            Get
                Return ResourceManager.GetString("_1293", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1294() As String
            Get
                Return ResourceManager.GetString("_1294", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1295() As String
            Get
                Return ResourceManager.GetString("_1295", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1296() As String
            Get
                Return ResourceManager.GetString("_1296", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1297() As String
            Get
                Return ResourceManager.GetString("_1297", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1298() As String
            Get
                Return ResourceManager.GetString("_1298", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1299() As String
            Get
                Return ResourceManager.GetString("_1299", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1300() As String
            Get
                Return ResourceManager.GetString("_1300", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1301() As String
            Get
                Return ResourceManager.GetString("_1301", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1302() As String
            Get
                Return ResourceManager.GetString("_1302", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1303() As String
            Get
                Return ResourceManager.GetString("_1303", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1304() As String
            Get
                Return ResourceManager.GetString("_1304", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1305() As String
            Get
                Return ResourceManager.GetString("_1305", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1306() As String
            Get
                Return ResourceManager.GetString("_1306", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1307() As String
            Get
                Return ResourceManager.GetString("_1307", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1308() As String
            Get
                Return ResourceManager.GetString("_1308", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1309() As String
            Get
                Return ResourceManager.GetString("_1309", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1310() As String
            Get
                Return ResourceManager.GetString("_1310", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1311() As String
            Get
                Return ResourceManager.GetString("_1311", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1312() As String
            Get
                Return ResourceManager.GetString("_1312", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1313() As String
            Get
                Return ResourceManager.GetString("_1313", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1314() As String
            Get
                Return ResourceManager.GetString("_1314", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1315() As String
            Get
                Return ResourceManager.GetString("_1315", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1316() As String
            Get
                Return ResourceManager.GetString("_1316", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1317() As String
            Get
                Return ResourceManager.GetString("_1317", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1318() As String
            Get
                Return ResourceManager.GetString("_1318", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1319() As String
            Get
                Return ResourceManager.GetString("_1319", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1320() As String
            Get
                Return ResourceManager.GetString("_1320", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1321() As String
            Get
                Return ResourceManager.GetString("_1321", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1322() As String
            Get
                Return ResourceManager.GetString("_1322", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1323() As String
            Get
                Return ResourceManager.GetString("_1323", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1324() As String
            Get
                Return ResourceManager.GetString("_1324", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1325() As String
            Get
                Return ResourceManager.GetString("_1325", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1326() As String
            Get
                Return ResourceManager.GetString("_1326", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1327() As String
            Get
                Return ResourceManager.GetString("_1327", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1328() As String
            Get
                Return ResourceManager.GetString("_1328", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _2B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2S1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2S1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3S1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3S1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _4S1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_4S1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _5S1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_5S1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _6S1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_6S1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7B1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7B1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7C() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7C", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7C1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7C1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7D1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7D1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7S() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7S", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7S1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_7S1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AB1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AB1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AC1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AC1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AD1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AD1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _AS1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_AS1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _CB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CB", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _CB1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CB1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _CC() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CC", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _CC1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CC1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _CD() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CD", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _CD1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_CD1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
