Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Display
Imports System.Math
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports OleDb

Partial Module LUGridShp

    ''' <summary>
    ''' Creates the "res" table in the output geodatabase and gives it one row per distinct SUBBASIN
    ''' among the MonitoringPoint features whose TYPE is 'R'. Each row is filled with fixed starting
    ''' values. The table is then read back in full and handed to the res and lwq file writers. It
    ''' expects m_wsnOutGDB to name an Access personal geodatabase that holds MonitoringPoint with
    ''' SUBBASIN and TYPE fields, and m_pApp to supply a status bar. When several reservoir points
    ''' share a subbasin, that subbasin still gets only one row.
    ''' </summary>
    Public Sub SetupResData()

        ' Any failure from the geodatabase calls, the Jet read-back or the two file writers jumps
        ' straight to ErrorHandler. All remaining steps after the failing one are skipped.
        On Error GoTo ErrorHandler

        ' The fields are placed into fixed slots, and the slot order becomes the column order of
        ' the new table. Every row write further down sets values by position (.Value(n)), not by
        ' name. Inserting, removing or reordering a field therefore shifts every later value into
        ' the wrong column.
        Dim pFields As IFields
595:    pFields = New Fields
        ' FieldCount is set to 98 before any slot is filled, and slots 0 through 97 are then each
        ' assigned exactly once. The count and the highest slot index plus one must stay equal.
        Dim pFieldsEdit As IFieldsEdit
598:    pFieldsEdit = pFields
599:    pFieldsEdit.FieldCount = 98

        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pFeatWorkspace As IFeatureWorkspace
        ' Reused for every field. It supplies both the Name and the AliasName of the field being
        ' built, so a field's alias always matches its name.
        Dim strTemp As String
        ' Becomes True as soon as one subbasin key has been added, so False after the scan means
        ' no reservoir points exist.
        Dim blnDone As Boolean
        Dim pTable As ITable
        Dim pStepProg As IStepProgressor
        Dim pOutFClass As IFeatureClass
        ' Holds the MonitoringPoint feature class through its ITable interface so it can be sorted
        ' and counted with the same TYPE filter.
        Dim pTableCursor As ITable
        Dim pQFilter As IQueryFilter
        ' Starts at 1 and is used as the progress step value.
        Dim lngCounter As Integer
        Dim pInRowBuffer As IRow
        ' Holds each dictionary key in turn. The key is the SUBBASIN value exactly as read from
        ' the monitoring point row, and it is written unchanged into the SUBBASIN column. A
        ' Scripting.Dictionary returns its keys in insertion order, so rows are created in the
        ' order the sorted cursor delivered them.
        Dim vSubbasin As Object
        ' Counts every reservoir point, duplicates included. It is therefore larger than D.Count
        ' whenever two points share a subbasin.
        Dim lngTotalRecords As Integer
        Dim pStatusBar As IStatusBar
        Dim pTableSortRiv As ITableSort
        ' The edit session wraps all row creation. Only StopEditing(True) saves the rows to the
        ' file.
        Dim pEd As IWorkspaceEdit
        ' An Access workspace factory, because the output geodatabase is a personal geodatabase
        ' file; the Jet connection below opens the same file.
        Dim pWorkspaceFact As IWorkspaceFactory
        ' Cursor over the reservoir points in sorted order, read once to fill the subbasin
        ' dictionary.
        Dim Rows As ICursor

608:    strTemp = "OID"
609:    pField = New Field
610:    pFieldEdit = pField
611:    With pFieldEdit
612:        .AliasName = strTemp
613:        .Name = strTemp
614:        .Type = esriFieldType.esriFieldTypeOID
615:    End With
616:    pFieldsEdit.Field(0) = pField

618:    strTemp = "SUBBASIN"
619:    pField = New Field
620:    pFieldEdit = pField
621:    With pFieldEdit
622:        .Length = 11
623:        .Precision = 11
624:        .Scale = 0
625:        .AliasName = strTemp
626:        .Name = strTemp
627:        .Type = esriFieldType.esriFieldTypeDouble
628:    End With
629:    pFieldsEdit.Field(1) = pField

631:    strTemp = "MORES"
632:    pField = New Field
633:    pFieldEdit = pField
634:    With pFieldEdit
635:        .Length = 6
636:        .Precision = 6
637:        .Scale = 0
638:        .AliasName = strTemp
639:        .Name = strTemp
640:        .Type = esriFieldType.esriFieldTypeInteger
641:    End With
642:    pFieldsEdit.Field(2) = pField

644:    strTemp = "IYRES"
645:    pField = New Field
646:    pFieldEdit = pField
647:    With pFieldEdit
648:        .Length = 6
649:        .Precision = 6
650:        .Scale = 0
651:        .AliasName = strTemp
652:        .Name = strTemp
653:        .Type = esriFieldType.esriFieldTypeInteger
654:    End With
655:    pFieldsEdit.Field(3) = pField

657:    strTemp = "RES_ESA"
658:    pField = New Field
659:    pFieldEdit = pField
660:    With pFieldEdit
661:        .Length = 8
662:        .Precision = 7
663:        .Scale = 1
664:        .AliasName = strTemp
665:        .Name = strTemp
666:        .Type = esriFieldType.esriFieldTypeSingle
667:    End With
668:    pFieldsEdit.Field(4) = pField

670:    strTemp = "RES_EVOL"
671:    pField = New Field
672:    pFieldEdit = pField
673:    With pFieldEdit
674:        .Length = 8
675:        .Precision = 7
676:        .Scale = 1
677:        .AliasName = strTemp
678:        .Name = strTemp
679:        .Type = esriFieldType.esriFieldTypeSingle
680:    End With
681:    pFieldsEdit.Field(5) = pField

683:    strTemp = "RES_PSA"
684:    pField = New Field
685:    pFieldEdit = pField
686:    With pFieldEdit
687:        .Length = 8
688:        .Precision = 7
689:        .Scale = 1
690:        .AliasName = strTemp
691:        .Name = strTemp
692:        .Type = esriFieldType.esriFieldTypeSingle
693:    End With
694:    pFieldsEdit.Field(6) = pField

696:    strTemp = "RES_PVOL"
697:    pField = New Field
698:    pFieldEdit = pField
699:    With pFieldEdit
700:        .Length = 8
701:        .Precision = 7
702:        .Scale = 1
703:        .AliasName = strTemp
704:        .Name = strTemp
705:        .Type = esriFieldType.esriFieldTypeSingle
706:    End With
707:    pFieldsEdit.Field(7) = pField

709:    strTemp = "RES_VOL"
710:    pField = New Field
711:    pFieldEdit = pField
712:    With pFieldEdit
713:        .Length = 8
714:        .Precision = 7
715:        .Scale = 1
716:        .AliasName = strTemp
717:        .Name = strTemp
718:        .Type = esriFieldType.esriFieldTypeSingle
719:    End With
720:    pFieldsEdit.Field(8) = pField

722:    strTemp = "RES_SED"
723:    pField = New Field
724:    pFieldEdit = pField
725:    With pFieldEdit
726:        .Length = 8
727:        .Precision = 7
728:        .Scale = 1
729:        .AliasName = strTemp
730:        .Name = strTemp
731:        .Type = esriFieldType.esriFieldTypeSingle
732:    End With
733:    pFieldsEdit.Field(9) = pField

735:    strTemp = "RES_NSED"
736:    pField = New Field
737:    pFieldEdit = pField
738:    With pFieldEdit
739:        .Length = 8
740:        .Precision = 7
741:        .Scale = 1
742:        .AliasName = strTemp
743:        .Name = strTemp
744:        .Type = esriFieldType.esriFieldTypeSingle
745:    End With
746:    pFieldsEdit.Field(10) = pField

748:    strTemp = "RES_K"
749:    pField = New Field
750:    pFieldEdit = pField
751:    With pFieldEdit
752:        .Length = 8
753:        .Precision = 7
754:        .Scale = 2
755:        .AliasName = strTemp
756:        .Name = strTemp
757:        .Type = esriFieldType.esriFieldTypeSingle
758:    End With
759:    pFieldsEdit.Field(11) = pField

761:    strTemp = "IRESCO"
762:    pField = New Field
763:    pFieldEdit = pField
764:    With pFieldEdit
765:        .Length = 6
766:        .Precision = 6
767:        .Scale = 0
768:        .AliasName = strTemp
769:        .Name = strTemp
770:        .Type = esriFieldType.esriFieldTypeInteger
771:    End With
772:    pFieldsEdit.Field(12) = pField

774:    strTemp = "OFLOWMX1"
775:    pField = New Field
776:    pFieldEdit = pField
777:    With pFieldEdit
778:        .Length = 10
779:        .Precision = 9
780:        .Scale = 1
781:        .AliasName = strTemp
782:        .Name = strTemp
783:        .Type = esriFieldType.esriFieldTypeDouble
784:    End With
785:    pFieldsEdit.Field(13) = pField

787:    strTemp = "OFLOWMX2"
788:    pField = New Field
789:    pFieldEdit = pField
790:    With pFieldEdit
791:        .Length = 10
792:        .Precision = 9
793:        .Scale = 1
794:        .AliasName = strTemp
795:        .Name = strTemp
796:        .Type = esriFieldType.esriFieldTypeDouble
797:    End With
798:    pFieldsEdit.Field(14) = pField

800:    strTemp = "OFLOWMX3"
801:    pField = New Field
802:    pFieldEdit = pField
803:    With pFieldEdit
804:        .Length = 10
805:        .Precision = 9
806:        .Scale = 1
807:        .AliasName = strTemp
808:        .Name = strTemp
809:        .Type = esriFieldType.esriFieldTypeDouble
810:    End With
811:    pFieldsEdit.Field(15) = pField

813:    strTemp = "OFLOWMX4"
814:    pField = New Field
815:    pFieldEdit = pField
816:    With pFieldEdit
817:        .Length = 10
818:        .Precision = 9
819:        .Scale = 1
820:        .AliasName = strTemp
821:        .Name = strTemp
822:        .Type = esriFieldType.esriFieldTypeDouble
823:    End With
824:    pFieldsEdit.Field(16) = pField

826:    strTemp = "OFLOWMX5"
827:    pField = New Field
828:    pFieldEdit = pField
829:    With pFieldEdit
830:        .Length = 10
831:        .Precision = 9
832:        .Scale = 1
833:        .AliasName = strTemp
834:        .Name = strTemp
835:        .Type = esriFieldType.esriFieldTypeDouble
836:    End With
837:    pFieldsEdit.Field(17) = pField

839:    strTemp = "OFLOWMX6"
840:    pField = New Field
841:    pFieldEdit = pField
842:    With pFieldEdit
843:        .Length = 10
844:        .Precision = 9
845:        .Scale = 1
846:        .AliasName = strTemp
847:        .Name = strTemp
848:        .Type = esriFieldType.esriFieldTypeDouble
849:    End With
850:    pFieldsEdit.Field(18) = pField

852:    strTemp = "OFLOWMX7"
853:    pField = New Field
854:    pFieldEdit = pField
855:    With pFieldEdit
856:        .Length = 10
857:        .Precision = 9
858:        .Scale = 1
859:        .AliasName = strTemp
860:        .Name = strTemp
861:        .Type = esriFieldType.esriFieldTypeDouble
862:    End With
863:    pFieldsEdit.Field(19) = pField

865:    strTemp = "OFLOWMX8"
866:    pField = New Field
867:    pFieldEdit = pField
868:    With pFieldEdit
869:        .Length = 10
870:        .Precision = 9
871:        .Scale = 1
872:        .AliasName = strTemp
873:        .Name = strTemp
874:        .Type = esriFieldType.esriFieldTypeDouble
875:    End With
876:    pFieldsEdit.Field(20) = pField

878:    strTemp = "OFLOWMX9"
879:    pField = New Field
880:    pFieldEdit = pField
881:    With pFieldEdit
882:        .Length = 10
883:        .Precision = 9
884:        .Scale = 1
885:        .AliasName = strTemp
886:        .Name = strTemp
887:        .Type = esriFieldType.esriFieldTypeDouble
888:    End With
889:    pFieldsEdit.Field(21) = pField

891:    strTemp = "OFLOWMX10"
892:    pField = New Field
893:    pFieldEdit = pField
894:    With pFieldEdit
895:        .Length = 10
896:        .Precision = 9
897:        .Scale = 1
898:        .AliasName = strTemp
899:        .Name = strTemp
900:        .Type = esriFieldType.esriFieldTypeDouble
901:    End With
902:    pFieldsEdit.Field(22) = pField

904:    strTemp = "OFLOWMX11"
905:    pField = New Field
906:    pFieldEdit = pField
907:    With pFieldEdit
908:        .Length = 10
909:        .Precision = 9
910:        .Scale = 1
911:        .AliasName = strTemp
912:        .Name = strTemp
913:        .Type = esriFieldType.esriFieldTypeDouble
914:    End With
915:    pFieldsEdit.Field(23) = pField

917:    strTemp = "OFLOWMX12"
918:    pField = New Field
919:    pFieldEdit = pField
920:    With pFieldEdit
921:        .Length = 10
922:        .Precision = 9
923:        .Scale = 1
924:        .AliasName = strTemp
925:        .Name = strTemp
926:        .Type = esriFieldType.esriFieldTypeDouble
927:    End With
928:    pFieldsEdit.Field(24) = pField

930:    strTemp = "OFLOWMN1"
931:    pField = New Field
932:    pFieldEdit = pField
933:    With pFieldEdit
934:        .Length = 10
935:        .Precision = 9
936:        .Scale = 1
937:        .AliasName = strTemp
938:        .Name = strTemp
939:        .Type = esriFieldType.esriFieldTypeDouble
940:    End With
941:    pFieldsEdit.Field(25) = pField

943:    strTemp = "OFLOWMN2"
944:    pField = New Field
945:    pFieldEdit = pField
946:    With pFieldEdit
947:        .Length = 10
948:        .Precision = 9
949:        .Scale = 1
950:        .AliasName = strTemp
951:        .Name = strTemp
952:        .Type = esriFieldType.esriFieldTypeDouble
953:    End With
954:    pFieldsEdit.Field(26) = pField

956:    strTemp = "OFLOWMN3"
957:    pField = New Field
958:    pFieldEdit = pField
959:    With pFieldEdit
960:        .Length = 10
961:        .Precision = 9
962:        .Scale = 1
963:        .AliasName = strTemp
964:        .Name = strTemp
965:        .Type = esriFieldType.esriFieldTypeDouble
966:    End With
967:    pFieldsEdit.Field(27) = pField

969:    strTemp = "OFLOWMN4"
970:    pField = New Field
971:    pFieldEdit = pField
972:    With pFieldEdit
973:        .Length = 10
974:        .Precision = 9
975:        .Scale = 1
976:        .AliasName = strTemp
977:        .Name = strTemp
978:        .Type = esriFieldType.esriFieldTypeDouble
979:    End With
980:    pFieldsEdit.Field(28) = pField

982:    strTemp = "OFLOWMN5"
983:    pField = New Field
984:    pFieldEdit = pField
985:    With pFieldEdit
986:        .Length = 10
987:        .Precision = 9
988:        .Scale = 1
989:        .AliasName = strTemp
990:        .Name = strTemp
991:        .Type = esriFieldType.esriFieldTypeDouble
992:    End With
993:    pFieldsEdit.Field(29) = pField

995:    strTemp = "OFLOWMN6"
996:    pField = New Field
997:    pFieldEdit = pField
998:    With pFieldEdit
999:        .Length = 10
1000:       .Precision = 9
1001:       .Scale = 1
1002:       .AliasName = strTemp
1003:       .Name = strTemp
1004:       .Type = esriFieldType.esriFieldTypeDouble
1005:   End With
1006:   pFieldsEdit.Field(30) = pField

1008:   strTemp = "OFLOWMN7"
1009:   pField = New Field
1010:   pFieldEdit = pField
1011:   With pFieldEdit
1012:       .Length = 10
1013:       .Precision = 9
1014:       .Scale = 1
1015:       .AliasName = strTemp
1016:       .Name = strTemp
1017:       .Type = esriFieldType.esriFieldTypeDouble
1018:   End With
1019:   pFieldsEdit.Field(31) = pField

1021:   strTemp = "OFLOWMN8"
1022:   pField = New Field
1023:   pFieldEdit = pField
1024:   With pFieldEdit
1025:       .Length = 10
1026:       .Precision = 9
1027:       .Scale = 1
1028:       .AliasName = strTemp
1029:       .Name = strTemp
1030:       .Type = esriFieldType.esriFieldTypeDouble
1031:   End With
1032:   pFieldsEdit.Field(32) = pField

1034:   strTemp = "OFLOWMN9"
1035:   pField = New Field
1036:   pFieldEdit = pField
1037:   With pFieldEdit
1038:       .Length = 10
1039:       .Precision = 9
1040:       .Scale = 1
1041:       .AliasName = strTemp
1042:       .Name = strTemp
1043:       .Type = esriFieldType.esriFieldTypeDouble
1044:   End With
1045:   pFieldsEdit.Field(33) = pField

1047:   strTemp = "OFLOWMN10"
1048:   pField = New Field
1049:   pFieldEdit = pField
1050:   With pFieldEdit
1051:       .Length = 10
1052:       .Precision = 9
1053:       .Scale = 1
1054:       .AliasName = strTemp
1055:       .Name = strTemp
1056:       .Type = esriFieldType.esriFieldTypeDouble
1057:   End With
1058:   pFieldsEdit.Field(34) = pField

1060:   strTemp = "OFLOWMN11"
1061:   pField = New Field
1062:   pFieldEdit = pField
1063:   With pFieldEdit
1064:       .Length = 10
1065:       .Precision = 9
1066:       .Scale = 1
1067:       .AliasName = strTemp
1068:       .Name = strTemp
1069:       .Type = esriFieldType.esriFieldTypeDouble
1070:   End With
1071:   pFieldsEdit.Field(35) = pField

1073:   strTemp = "OFLOWMN12"
1074:   pField = New Field
1075:   pFieldEdit = pField
1076:   With pFieldEdit
1077:       .Length = 10
1078:       .Precision = 9
1079:       .Scale = 1
1080:       .AliasName = strTemp
1081:       .Name = strTemp
1082:       .Type = esriFieldType.esriFieldTypeDouble
1083:   End With
1084:   pFieldsEdit.Field(36) = pField

1086:   strTemp = "RES_RR"
1087:   pField = New Field
1088:   pFieldEdit = pField
1089:   With pFieldEdit
1090:       .Length = 8
1091:       .Precision = 7
1092:       .Scale = 1
1093:       .AliasName = strTemp
1094:       .Name = strTemp
1095:       .Type = esriFieldType.esriFieldTypeSingle
1096:   End With
1097:   pFieldsEdit.Field(37) = pField

1099:   strTemp = "RESMONO"
1100:   pField = New Field
1101:   pFieldEdit = pField
1102:   With pFieldEdit
1103:       .Length = 254
1104:       .Precision = 0
1105:       .Scale = 0
1106:       .AliasName = strTemp
1107:       .Name = strTemp
1108:       .Type = esriFieldType.esriFieldTypeString
1109:   End With
1110:   pFieldsEdit.Field(38) = pField

1112:   strTemp = "IFLOOD1R"
1113:   pField = New Field
1114:   pFieldEdit = pField
1115:   With pFieldEdit
1116:       .Length = 6
1117:       .Precision = 6
1118:       .Scale = 0
1119:       .AliasName = strTemp
1120:       .Name = strTemp
1121:       .Type = esriFieldType.esriFieldTypeInteger
1122:   End With
1123:   pFieldsEdit.Field(39) = pField

1125:   strTemp = "IFLOOD2R"
1126:   pField = New Field
1127:   pFieldEdit = pField
1128:   With pFieldEdit
1129:       .Length = 6
1130:       .Precision = 6
1131:       .Scale = 0
1132:       .AliasName = strTemp
1133:       .Name = strTemp
1134:       .Type = esriFieldType.esriFieldTypeInteger
1135:   End With
1136:   pFieldsEdit.Field(40) = pField

1138:   strTemp = "NDTARGR"
1139:   pField = New Field
1140:   pFieldEdit = pField
1141:   With pFieldEdit
1142:       .Length = 6
1143:       .Precision = 6
1144:       .Scale = 0
1145:       .AliasName = strTemp
1146:       .Name = strTemp
1147:       .Type = esriFieldType.esriFieldTypeInteger
1148:   End With
1149:   pFieldsEdit.Field(41) = pField

1151:   strTemp = "STARG1"
1152:   pField = New Field
1153:   pFieldEdit = pField
1154:   With pFieldEdit
1155:       .Length = 10
1156:       .Precision = 9
1157:       .Scale = 1
1158:       .AliasName = strTemp
1159:       .Name = strTemp
1160:       .Type = esriFieldType.esriFieldTypeDouble
1161:   End With
1162:   pFieldsEdit.Field(42) = pField

1164:   strTemp = "STARG2"
1165:   pField = New Field
1166:   pFieldEdit = pField
1167:   With pFieldEdit
1168:       .Length = 10
1169:       .Precision = 9
1170:       .Scale = 1
1171:       .AliasName = strTemp
1172:       .Name = strTemp
1173:       .Type = esriFieldType.esriFieldTypeDouble
1174:   End With
1175:   pFieldsEdit.Field(43) = pField

1177:   strTemp = "STARG3"
1178:   pField = New Field
1179:   pFieldEdit = pField
1180:   With pFieldEdit
1181:       .Length = 10
1182:       .Precision = 9
1183:       .Scale = 1
1184:       .AliasName = strTemp
1185:       .Name = strTemp
1186:       .Type = esriFieldType.esriFieldTypeDouble
1187:   End With
1188:   pFieldsEdit.Field(44) = pField

1190:   strTemp = "STARG4"
1191:   pField = New Field
1192:   pFieldEdit = pField
1193:   With pFieldEdit
1194:       .Length = 10
1195:       .Precision = 9
1196:       .Scale = 1
1197:       .AliasName = strTemp
1198:       .Name = strTemp
1199:       .Type = esriFieldType.esriFieldTypeDouble
1200:   End With
1201:   pFieldsEdit.Field(45) = pField

1203:   strTemp = "STARG5"
1204:   pField = New Field
1205:   pFieldEdit = pField
1206:   With pFieldEdit
1207:       .Length = 10
1208:       .Precision = 9
1209:       .Scale = 1
1210:       .AliasName = strTemp
1211:       .Name = strTemp
1212:       .Type = esriFieldType.esriFieldTypeDouble
1213:   End With
1214:   pFieldsEdit.Field(46) = pField

1216:   strTemp = "STARG6"
1217:   pField = New Field
1218:   pFieldEdit = pField
1219:   With pFieldEdit
1220:       .Length = 10
1221:       .Precision = 9
1222:       .Scale = 1
1223:       .AliasName = strTemp
1224:       .Name = strTemp
1225:       .Type = esriFieldType.esriFieldTypeDouble
1226:   End With
1227:   pFieldsEdit.Field(47) = pField

1229:   strTemp = "STARG7"
1230:   pField = New Field
1231:   pFieldEdit = pField
1232:   With pFieldEdit
1233:       .Length = 10
1234:       .Precision = 9
1235:       .Scale = 1
1236:       .AliasName = strTemp
1237:       .Name = strTemp
1238:       .Type = esriFieldType.esriFieldTypeDouble
1239:   End With
1240:   pFieldsEdit.Field(48) = pField

1242:   strTemp = "STARG8"
1243:   pField = New Field
1244:   pFieldEdit = pField
1245:   With pFieldEdit
1246:       .Length = 10
1247:       .Precision = 9
1248:       .Scale = 1
1249:       .AliasName = strTemp
1250:       .Name = strTemp
1251:       .Type = esriFieldType.esriFieldTypeDouble
1252:   End With
1253:   pFieldsEdit.Field(49) = pField

1255:   strTemp = "STARG9"
1256:   pField = New Field
1257:   pFieldEdit = pField
1258:   With pFieldEdit
1259:       .Length = 10
1260:       .Precision = 9
1261:       .Scale = 1
1262:       .AliasName = strTemp
1263:       .Name = strTemp
1264:       .Type = esriFieldType.esriFieldTypeDouble
1265:   End With
1266:   pFieldsEdit.Field(50) = pField

1268:   strTemp = "STARG10"
1269:   pField = New Field
1270:   pFieldEdit = pField
1271:   With pFieldEdit
1272:       .Length = 10
1273:       .Precision = 9
1274:       .Scale = 1
1275:       .AliasName = strTemp
1276:       .Name = strTemp
1277:       .Type = esriFieldType.esriFieldTypeDouble
1278:   End With
1279:   pFieldsEdit.Field(51) = pField

1281:   strTemp = "STARG11"
1282:   pField = New Field
1283:   pFieldEdit = pField
1284:   With pFieldEdit
1285:       .Length = 10
1286:       .Precision = 9
1287:       .Scale = 1
1288:       .AliasName = strTemp
1289:       .Name = strTemp
1290:       .Type = esriFieldType.esriFieldTypeDouble
1291:   End With
1292:   pFieldsEdit.Field(52) = pField

1294:   strTemp = "STARG12"
1295:   pField = New Field
1296:   pFieldEdit = pField
1297:   With pFieldEdit
1298:       .Length = 10
1299:       .Precision = 9
1300:       .Scale = 1
1301:       .AliasName = strTemp
1302:       .Name = strTemp
1303:       .Type = esriFieldType.esriFieldTypeDouble
1304:   End With
1305:   pFieldsEdit.Field(53) = pField

1307:   strTemp = "RESDAYO"
1308:   pField = New Field
1309:   pFieldEdit = pField
1310:   With pFieldEdit
1311:       .Length = 254
1312:       .Precision = 0
1313:       .Scale = 0
1314:       .AliasName = strTemp
1315:       .Name = strTemp
1316:       .Type = esriFieldType.esriFieldTypeString
1317:   End With
1318:   pFieldsEdit.Field(54) = pField

1320:   strTemp = "WURESN1"
1321:   pField = New Field
1322:   pFieldEdit = pField
1323:   With pFieldEdit
1324:       .Length = 10
1325:       .Precision = 9
1326:       .Scale = 1
1327:       .AliasName = strTemp
1328:       .Name = strTemp
1329:       .Type = esriFieldType.esriFieldTypeDouble
1330:   End With
1331:   pFieldsEdit.Field(55) = pField

1333:   strTemp = "WURESN2"
1334:   pField = New Field
1335:   pFieldEdit = pField
1336:   With pFieldEdit
1337:       .Length = 10
1338:       .Precision = 9
1339:       .Scale = 1
1340:       .AliasName = strTemp
1341:       .Name = strTemp
1342:       .Type = esriFieldType.esriFieldTypeDouble
1343:   End With
1344:   pFieldsEdit.Field(56) = pField

1346:   strTemp = "WURESN3"
1347:   pField = New Field
1348:   pFieldEdit = pField
1349:   With pFieldEdit
1350:       .Length = 10
1351:       .Precision = 9
1352:       .Scale = 1
1353:       .AliasName = strTemp
1354:       .Name = strTemp
1355:       .Type = esriFieldType.esriFieldTypeDouble
1356:   End With
1357:   pFieldsEdit.Field(57) = pField

1359:   strTemp = "WURESN4"
1360:   pField = New Field
1361:   pFieldEdit = pField
1362:   With pFieldEdit
1363:       .Length = 10
1364:       .Precision = 9
1365:       .Scale = 1
1366:       .AliasName = strTemp
1367:       .Name = strTemp
1368:       .Type = esriFieldType.esriFieldTypeDouble
1369:   End With
1370:   pFieldsEdit.Field(58) = pField

1372:   strTemp = "WURESN5"
1373:   pField = New Field
1374:   pFieldEdit = pField
1375:   With pFieldEdit
1376:       .Length = 10
1377:       .Precision = 9
1378:       .Scale = 1
1379:       .AliasName = strTemp
1380:       .Name = strTemp
1381:       .Type = esriFieldType.esriFieldTypeDouble
1382:   End With
1383:   pFieldsEdit.Field(59) = pField

1385:   strTemp = "WURESN6"
1386:   pField = New Field
1387:   pFieldEdit = pField
1388:   With pFieldEdit
1389:       .Length = 10
1390:       .Precision = 9
1391:       .Scale = 1
1392:       .AliasName = strTemp
1393:       .Name = strTemp
1394:       .Type = esriFieldType.esriFieldTypeDouble
1395:   End With
1396:   pFieldsEdit.Field(60) = pField

1398:   strTemp = "WURESN7"
1399:   pField = New Field
1400:   pFieldEdit = pField
1401:   With pFieldEdit
1402:       .Length = 10
1403:       .Precision = 9
1404:       .Scale = 1
1405:       .AliasName = strTemp
1406:       .Name = strTemp
1407:       .Type = esriFieldType.esriFieldTypeDouble
1408:   End With
1409:   pFieldsEdit.Field(61) = pField

1411:   strTemp = "WURESN8"
1412:   pField = New Field
1413:   pFieldEdit = pField
1414:   With pFieldEdit
1415:       .Length = 10
1416:       .Precision = 9
1417:       .Scale = 1
1418:       .AliasName = strTemp
1419:       .Name = strTemp
1420:       .Type = esriFieldType.esriFieldTypeDouble
1421:   End With
1422:   pFieldsEdit.Field(62) = pField

1424:   strTemp = "WURESN9"
1425:   pField = New Field
1426:   pFieldEdit = pField
1427:   With pFieldEdit
1428:       .Length = 10
1429:       .Precision = 9
1430:       .Scale = 1
1431:       .AliasName = strTemp
1432:       .Name = strTemp
1433:       .Type = esriFieldType.esriFieldTypeDouble
1434:   End With
1435:   pFieldsEdit.Field(63) = pField

1437:   strTemp = "WURESN10"
1438:   pField = New Field
1439:   pFieldEdit = pField
1440:   With pFieldEdit
1441:       .Length = 10
1442:       .Precision = 9
1443:       .Scale = 1
1444:       .AliasName = strTemp
1445:       .Name = strTemp
1446:       .Type = esriFieldType.esriFieldTypeDouble
1447:   End With
1448:   pFieldsEdit.Field(64) = pField

1450:   strTemp = "WURESN11"
1451:   pField = New Field
1452:   pFieldEdit = pField
1453:   With pFieldEdit
1454:       .Length = 10
1455:       .Precision = 9
1456:       .Scale = 1
1457:       .AliasName = strTemp
1458:       .Name = strTemp
1459:       .Type = esriFieldType.esriFieldTypeDouble
1460:   End With
1461:   pFieldsEdit.Field(65) = pField

1463:   strTemp = "WURESN12"
1464:   pField = New Field
1465:   pFieldEdit = pField
1466:   With pFieldEdit
1467:       .Length = 10
1468:       .Precision = 9
1469:       .Scale = 1
1470:       .AliasName = strTemp
1471:       .Name = strTemp
1472:       .Type = esriFieldType.esriFieldTypeDouble
1473:   End With
1474:   pFieldsEdit.Field(66) = pField

1476:   strTemp = "WURTNF"
1477:   pField = New Field
1478:   pFieldEdit = pField
1479:   With pFieldEdit
1480:       .Length = 8
1481:       .Precision = 7
1482:       .Scale = 3
1483:       .AliasName = strTemp
1484:       .Name = strTemp
1485:       .Type = esriFieldType.esriFieldTypeSingle
1486:   End With
1487:   pFieldsEdit.Field(67) = pField

1489:   strTemp = "IRES1"
1490:   pField = New Field
1491:   pFieldEdit = pField
1492:   With pFieldEdit
1493:       .Length = 6
1494:       .Precision = 6
1495:       .Scale = 0
1496:       .AliasName = strTemp
1497:       .Name = strTemp
1498:       .Type = esriFieldType.esriFieldTypeInteger
1499:   End With
1500:   pFieldsEdit.Field(68) = pField

1502:   strTemp = "IRES2"
1503:   pField = New Field
1504:   pFieldEdit = pField
1505:   With pFieldEdit
1506:       .Length = 6
1507:       .Precision = 6
1508:       .Scale = 0
1509:       .AliasName = strTemp
1510:       .Name = strTemp
1511:       .Type = esriFieldType.esriFieldTypeInteger
1512:   End With
1513:   pFieldsEdit.Field(69) = pField

1515:   strTemp = "PSETLR1"
1516:   pField = New Field
1517:   pFieldEdit = pField
1518:   With pFieldEdit
1519:       .Length = 8
1520:       .Precision = 7
1521:       .Scale = 3
1522:       .AliasName = strTemp
1523:       .Name = strTemp
1524:       .Type = esriFieldType.esriFieldTypeSingle
1525:   End With
1526:   pFieldsEdit.Field(70) = pField

1528:   strTemp = "PSETLR2"
1529:   pField = New Field
1530:   pFieldEdit = pField
1531:   With pFieldEdit
1532:       .Length = 8
1533:       .Precision = 7
1534:       .Scale = 3
1535:       .AliasName = strTemp
1536:       .Name = strTemp
1537:       .Type = esriFieldType.esriFieldTypeSingle
1538:   End With
1539:   pFieldsEdit.Field(71) = pField

1541:   strTemp = "NSETLR1"
1542:   pField = New Field
1543:   pFieldEdit = pField
1544:   With pFieldEdit
1545:       .Length = 8
1546:       .Precision = 7
1547:       .Scale = 3
1548:       .AliasName = strTemp
1549:       .Name = strTemp
1550:       .Type = esriFieldType.esriFieldTypeSingle
1551:   End With
1552:   pFieldsEdit.Field(72) = pField

1554:   strTemp = "NSETLR2"
1555:   pField = New Field
1556:   pFieldEdit = pField
1557:   With pFieldEdit
1558:       .Length = 8
1559:       .Precision = 7
1560:       .Scale = 3
1561:       .AliasName = strTemp
1562:       .Name = strTemp
1563:       .Type = esriFieldType.esriFieldTypeSingle
1564:   End With
1565:   pFieldsEdit.Field(73) = pField

1567:   strTemp = "CHLAR"
1568:   pField = New Field
1569:   pFieldEdit = pField
1570:   With pFieldEdit
1571:       .Length = 8
1572:       .Precision = 7
1573:       .Scale = 3
1574:       .AliasName = strTemp
1575:       .Name = strTemp
1576:       .Type = esriFieldType.esriFieldTypeSingle
1577:   End With
1578:   pFieldsEdit.Field(74) = pField

1580:   strTemp = "SECCIR"
1581:   pField = New Field
1582:   pFieldEdit = pField
1583:   With pFieldEdit
1584:       .Length = 8
1585:       .Precision = 7
1586:       .Scale = 3
1587:       .AliasName = strTemp
1588:       .Name = strTemp
1589:       .Type = esriFieldType.esriFieldTypeSingle
1590:   End With
1591:   pFieldsEdit.Field(75) = pField

1593:   strTemp = "RES_ORGP"
1594:   pField = New Field
1595:   pFieldEdit = pField
1596:   With pFieldEdit
1597:       .Length = 8
1598:       .Precision = 7
1599:       .Scale = 3
1600:       .AliasName = strTemp
1601:       .Name = strTemp
1602:       .Type = esriFieldType.esriFieldTypeSingle
1603:   End With
1604:   pFieldsEdit.Field(76) = pField

1606:   strTemp = "RES_SOLP"
1607:   pField = New Field
1608:   pFieldEdit = pField
1609:   With pFieldEdit
1610:       .Length = 8
1611:       .Precision = 7
1612:       .Scale = 3
1613:       .AliasName = strTemp
1614:       .Name = strTemp
1615:       .Type = esriFieldType.esriFieldTypeSingle
1616:   End With
1617:   pFieldsEdit.Field(77) = pField

1619:   strTemp = "RES_ORGN"
1620:   pField = New Field
1621:   pFieldEdit = pField
1622:   With pFieldEdit
1623:       .Length = 8
1624:       .Precision = 7
1625:       .Scale = 3
1626:       .AliasName = strTemp
1627:       .Name = strTemp
1628:       .Type = esriFieldType.esriFieldTypeSingle
1629:   End With
1630:   pFieldsEdit.Field(78) = pField

1632:   strTemp = "RES_NO3"
1633:   pField = New Field
1634:   pFieldEdit = pField
1635:   With pFieldEdit
1636:       .Length = 8
1637:       .Precision = 7
1638:       .Scale = 3
1639:       .AliasName = strTemp
1640:       .Name = strTemp
1641:       .Type = esriFieldType.esriFieldTypeSingle
1642:   End With
1643:   pFieldsEdit.Field(79) = pField

1645:   strTemp = "RES_NH3"
1646:   pField = New Field
1647:   pFieldEdit = pField
1648:   With pFieldEdit
1649:       .Length = 8
1650:       .Precision = 7
1651:       .Scale = 3
1652:       .AliasName = strTemp
1653:       .Name = strTemp
1654:       .Type = esriFieldType.esriFieldTypeSingle
1655:   End With
1656:   pFieldsEdit.Field(80) = pField

1658:   strTemp = "RES_NO2"
1659:   pField = New Field
1660:   pFieldEdit = pField
1661:   With pFieldEdit
1662:       .Length = 8
1663:       .Precision = 7
1664:       .Scale = 3
1665:       .AliasName = strTemp
1666:       .Name = strTemp
1667:       .Type = esriFieldType.esriFieldTypeSingle
1668:   End With
1669:   pFieldsEdit.Field(81) = pField

1671:   strTemp = "LKPST_CONC"
1672:   pField = New Field
1673:   pFieldEdit = pField
1674:   With pFieldEdit
1675:       .Length = 8
1676:       .Precision = 7
1677:       .Scale = 3
1678:       .AliasName = strTemp
1679:       .Name = strTemp
1680:       .Type = esriFieldType.esriFieldTypeSingle
1681:   End With
1682:   pFieldsEdit.Field(82) = pField

1684:   strTemp = "LKPST_REA"
1685:   pField = New Field
1686:   pFieldEdit = pField
1687:   With pFieldEdit
1688:       .Length = 8
1689:       .Precision = 7
1690:       .Scale = 3
1691:       .AliasName = strTemp
1692:       .Name = strTemp
1693:       .Type = esriFieldType.esriFieldTypeSingle
1694:   End With
1695:   pFieldsEdit.Field(83) = pField

1697:   strTemp = "LKPST_VOL"
1698:   pField = New Field
1699:   pFieldEdit = pField
1700:   With pFieldEdit
1701:       .Length = 8
1702:       .Precision = 7
1703:       .Scale = 3
1704:       .AliasName = strTemp
1705:       .Name = strTemp
1706:       .Type = esriFieldType.esriFieldTypeSingle
1707:   End With
1708:   pFieldsEdit.Field(84) = pField

1710:   strTemp = "LKPST_KOC"
1711:   pField = New Field
1712:   pFieldEdit = pField
1713:   With pFieldEdit
1714:       .Length = 8
1715:       .Precision = 7
1716:       .Scale = 3
1717:       .AliasName = strTemp
1718:       .Name = strTemp
1719:       .Type = esriFieldType.esriFieldTypeSingle
1720:   End With
1721:   pFieldsEdit.Field(85) = pField

1723:   strTemp = "LKPST_STL"
1724:   pField = New Field
1725:   pFieldEdit = pField
1726:   With pFieldEdit
1727:       .Length = 8
1728:       .Precision = 7
1729:       .Scale = 3
1730:       .AliasName = strTemp
1731:       .Name = strTemp
1732:       .Type = esriFieldType.esriFieldTypeSingle
1733:   End With
1734:   pFieldsEdit.Field(86) = pField

1736:   strTemp = "LKPST_RSP"
1737:   pField = New Field
1738:   pFieldEdit = pField
1739:   With pFieldEdit
1740:       .Length = 8
1741:       .Precision = 7
1742:       .Scale = 3
1743:       .AliasName = strTemp
1744:       .Name = strTemp
1745:       .Type = esriFieldType.esriFieldTypeSingle
1746:   End With
1747:   pFieldsEdit.Field(87) = pField

1749:   strTemp = "LKPST_MIX"
1750:   pField = New Field
1751:   pFieldEdit = pField
1752:   With pFieldEdit
1753:       .Length = 8
1754:       .Precision = 7
1755:       .Scale = 3
1756:       .AliasName = strTemp
1757:       .Name = strTemp
1758:       .Type = esriFieldType.esriFieldTypeSingle
1759:   End With
1760:   pFieldsEdit.Field(88) = pField

1762:   strTemp = "LKSPSTCONC"
1763:   pField = New Field
1764:   pFieldEdit = pField
1765:   With pFieldEdit
1766:       .Length = 8
1767:       .Precision = 7
1768:       .Scale = 3
1769:       .AliasName = strTemp
1770:       .Name = strTemp
1771:       .Type = esriFieldType.esriFieldTypeSingle
1772:   End With
1773:   pFieldsEdit.Field(89) = pField

1775:   strTemp = "LKSPST_REA"
1776:   pField = New Field
1777:   pFieldEdit = pField
1778:   With pFieldEdit
1779:       .Length = 8
1780:       .Precision = 7
1781:       .Scale = 3
1782:       .AliasName = strTemp
1783:       .Name = strTemp
1784:       .Type = esriFieldType.esriFieldTypeSingle
1785:   End With
1786:   pFieldsEdit.Field(90) = pField

1788:   strTemp = "LKSPST_BRY"
1789:   pField = New Field
1790:   pFieldEdit = pField
1791:   With pFieldEdit
1792:       .Length = 8
1793:       .Precision = 7
1794:       .Scale = 3
1795:       .AliasName = strTemp
1796:       .Name = strTemp
1797:       .Type = esriFieldType.esriFieldTypeSingle
1798:   End With
1799:   pFieldsEdit.Field(91) = pField

1801:   strTemp = "LKSPST_ACT"
1802:   pField = New Field
1803:   pFieldEdit = pField
1804:   With pFieldEdit
1805:       .Length = 8
1806:       .Precision = 7
1807:       .Scale = 3
1808:       .AliasName = strTemp
1809:       .Name = strTemp
1810:       .Type = esriFieldType.esriFieldTypeSingle
1811:   End With
1812:   pFieldsEdit.Field(92) = pField

        ' Two decimal places here, unlike the one-decimal volume and sediment fields; the default
        ' written later is 10.
        strTemp = "RES_D50"
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 8
            .Precision = 7
            .Scale = 2
            .AliasName = strTemp
            .Name = strTemp
            .Type = esriFieldType.esriFieldTypeSingle
        End With
        pFieldsEdit.Field(93) = pField

        ' Declared as a whole-number double like SUBBASIN, with scale 0.
        strTemp = "RESID_FIG"
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = strTemp
            .Name = strTemp
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(94) = pField

        strTemp = "EVRSV"
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = strTemp
            .Name = strTemp
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(95) = pField

        ' A whole-number double with scale 0; the default written later is 0.
        strTemp = "OFLOWMN_FPS"
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = strTemp
            .Name = strTemp
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        pFieldsEdit.Field(96) = pField

        ' A whole-number double with scale 0; the default written later is 1.
        strTemp = "STARG_FPS"
        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = 11
            .Precision = 11
            .Scale = 0
            .AliasName = strTemp
            .Name = strTemp
            .Type = esriFieldType.esriFieldTypeDouble
        End With
        ' Slot 97 is the last one the FieldCount of 98 allows. A new field goes in slot 98
        ' together with a larger FieldCount, and it also needs a matching .Value(98) in the row
        ' loop.
        pFieldsEdit.Field(97) = pField

1820:   pWorkspaceFact = New AccessWorkspaceFactory
1821:   pFeatWorkspace = pWorkspaceFact.OpenFromFile(m_wsnOutGDB, 0)

1825:   pTable = CreatePGDBTable(pFeatWorkspace, "res", pFields)

1832:   pOutFClass = pFeatWorkspace.OpenFeatureClass("MonitoringPoint")

1834:   pTableCursor = pOutFClass

1839:   pQFilter = New QueryFilter
1840:   pQFilter.WhereClause = "TYPE= 'R'"

1843:   pTableSortRiv = pSortedTable(pTableCursor, "SUBBASIN", True, False, pQFilter)

1846:   lngTotalRecords = pTableCursor.RowCount(pQFilter)

1851:   Dim D As New Scripting.Dictionary
1852:   D.CompareMode = Scripting.CompareMethod.BinaryCompare

1854:   Rows = pTableSortRiv.Rows

1858:   blnDone = False

1860:   pInRowBuffer = Rows.NextRow
1861:   Do Until pInRowBuffer Is Nothing
1862:       If Not D.Exists(pInRowBuffer.Value(pInRowBuffer.Fields.FindField("SUBBASIN"))) Then
1863:           D.Add(pInRowBuffer.Value(pInRowBuffer.Fields.FindField("SUBBASIN")), "PS")
1864:           blnDone = True
1865:       End If
1866:       pInRowBuffer = Rows.NextRow
1867:   Loop

1869:   If blnDone = False Then
            ' No reservoir point was found, so the method returns before the progress bar, the
            ' edit session and the file writers. The "res" table has already been created at this
            ' point, so it stays in the geodatabase with no rows, and no res or lwq file is
            ' written.
            Exit Sub
        End If

1876:   pStatusBar = m_pApp.StatusBar
        'set up progress bar
1878:   pStepProg = pStatusBar.ProgressBar

1881:   lngCounter = 1

        ' The range is the number of distinct subbasins in the dictionary, not the count of
        ' reservoir points. For example, reservoir points in subbasins 4, 4 and 7 give a range of
        ' 0 to 2, and two rows are written.
        With pStepProg
1885:       .MinRange = 0
1886:       .MaxRange = D.Count
1887:       .StepValue = lngCounter
1888:       .Message = "Building res Table"
        End With

        'start editing
1892:   pEd = pFeatWorkspace
1894:   pEd.StartEditing(True)
1895:   pEd.StartEditOperation()

        ' Counts 1 through D.Count while the dictionary keys are visited; it drives both the
        ' progress position and the message text.
        Dim lngPosition As Integer
1900:   lngPosition = 0

1905:   For Each vSubbasin In D.Keys
1906:       lngPosition = lngPosition + 1
            ' Position tracks the current subbasin, so the message reads, for example, "Building
            ' res Table Subbasin # 2 of 5" on the second of five rows.
            With pStepProg
1908:           .Position = lngPosition
1909:           .Message = "Building res Table Subbasin # " & lngPosition & " of " & D.Count
1910:           .Step()
1911:           .Show()
            End With

1913:       pInRowBuffer = pTable.CreateRow

1914:       With pInRowBuffer
1915:           .Value(1) = vSubbasin
1916:           .Value(2) = 0
1917:           .Value(3) = 0
1918:           .Value(4) = 1
1919:           .Value(5) = 15
1920:           .Value(6) = 1
1921:           .Value(7) = 10
1922:           .Value(8) = 10
1923:           .Value(9) = 1
1924:           .Value(10) = 1
1925:           .Value(11) = 0
1926:           .Value(12) = 0
1927:           .Value(13) = 0
1928:           .Value(14) = 0
1929:           .Value(15) = 0
1930:           .Value(16) = 0
1931:           .Value(17) = 0
1932:           .Value(18) = 0
1933:           .Value(19) = 0
1934:           .Value(20) = 0
1935:           .Value(21) = 0
1936:           .Value(22) = 0
1937:           .Value(23) = 0
1938:           .Value(24) = 0
1939:           .Value(25) = 0
1940:           .Value(26) = 0
1941:           .Value(27) = 0
1942:           .Value(28) = 0
1943:           .Value(29) = 0
1944:           .Value(30) = 0
1945:           .Value(31) = 0
1946:           .Value(32) = 0
1947:           .Value(33) = 0
1948:           .Value(34) = 0
1949:           .Value(35) = 0
1950:           .Value(36) = 0
1951:           .Value(37) = 0.1
1952:           .Value(38) = ""
1953:           .Value(39) = 1
1954:           .Value(40) = 1
1955:           .Value(41) = 1
1956:           .Value(42) = 0
1957:           .Value(43) = 0
1958:           .Value(44) = 0
1959:           .Value(45) = 0
1960:           .Value(46) = 0
1961:           .Value(47) = 0
1962:           .Value(48) = 0
1963:           .Value(49) = 0
1964:           .Value(50) = 0
1965:           .Value(51) = 0
1966:           .Value(52) = 0
1967:           .Value(53) = 0

1969:           .Value(54) = ""
1970:           .Value(55) = 0
1971:           .Value(56) = 0
1972:           .Value(57) = 0
1973:           .Value(58) = 0
1974:           .Value(59) = 0
1975:           .Value(60) = 0
1976:           .Value(61) = 0
1977:           .Value(62) = 0
1978:           .Value(63) = 0
1979:           .Value(64) = 0
1980:           .Value(65) = 0
1981:           .Value(66) = 0

1983:           .Value(67) = 0
1984:           .Value(68) = 1
1985:           .Value(69) = 1
1986:           .Value(70) = 10
1987:           .Value(71) = 10
1988:           .Value(72) = 5.5
1989:           .Value(73) = 5.5
1990:           .Value(74) = 1
1991:           .Value(75) = 1
1992:           .Value(76) = 0
1993:           .Value(77) = 0
1994:           .Value(78) = 0
1995:           .Value(79) = 0
1996:           .Value(80) = 0
1997:           .Value(81) = 0
1998:           .Value(82) = 0
1999:           .Value(83) = 0
2000:           .Value(84) = 0
2001:           .Value(85) = 0
2002:           .Value(86) = 0
2003:           .Value(87) = 0
2004:           .Value(88) = 0
2005:           .Value(89) = 0
2006:           .Value(90) = 0
2007:           .Value(91) = 0
2008:           .Value(92) = 0
                ' Positional writes for the last fields: 93 is RES_D50, 95 is EVRSV, 96 is
                ' OFLOWMN_FPS and 97 is STARG_FPS. The positions follow the slot numbers used when
                ' the fields were built, so they have to change together with them.
                .Value(93) = 10
                ' EVRSV receives 0.6 even though the field was declared with scale 0.
                .Value(95) = 0.6
                .Value(96) = 0
                .Value(97) = 1

2011:           .Store()
2012:       End With

2013:   Next vSubbasin

2015:   pEd.StopEditOperation()
2016:   pEd.StopEditing(True)
2017:   pStepProg.Hide()

        'ACCESS
        Dim oleConn_Access As OleDb.OleDbConnection

        ' The same personal geodatabase file is opened again, this time through the Jet 4.0 OLE DB
        ' provider, to read back the table just written. This only happens after the edit session
        ' has been stopped with save, so the stored rows are in the file this second connection
        ' reads. Moving the read-back above StopEditing would risk reading an empty or partial
        ' table. The Jet 4.0 provider is available only to 32-bit processes.
        oleConn_Access = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_wsnOutGDB)
        ' Opening fails if the Jet provider is not available to the running process. Control then
        ' goes to ErrorHandler, and by that point the "res" rows are already saved.
        oleConn_Access.Open()

        Dim oleCmd_Access As OleDb.OleDbCommand
        Dim sqlstring As String
        ' Reads every column, OID included, in table order. That is the same order as the field
        ' slots built above, so both writers see the same column layout.
        sqlstring = "SELECT * FROM res;"
        ' The command is tied to the open connection, so the adapter runs it on that connection
        ' rather than opening one of its own.
        oleCmd_Access = New OleDbCommand(sqlstring, oleConn_Access)
        ' Thirty seconds for the SELECT to complete.
        oleCmd_Access.CommandTimeout = 30

        Dim oleAdapter_Access As OleDb.OleDbDataAdapter
        oleAdapter_Access = New OleDb.OleDbDataAdapter
        ' Only a SelectCommand is set. The adapter is used here to read the table, with no update,
        ' insert or delete commands.
        oleAdapter_Access.SelectCommand = oleCmd_Access

        Dim pDataset As DataSet
        ' A new, empty DataSet is created, so "tblRes" is the only table in it after Fill.
        pDataset = New DataSet

        ' Fill loads the whole "res" table into a DataTable named "tblRes". Because the connection
        ' was opened beforehand, Fill leaves it open afterwards.
        oleAdapter_Access.Fill(pDataset, "tblRes")

        Dim reses As DataTable
        ' This in-memory copy is what both writers receive, so neither of them touches the
        ' geodatabase table directly.
        reses = pDataset.Tables("tblRes")

        ' Both writers are given the same DataTable, one row per reservoir subbasin.
        Call PrintResFile(reses)
        ' PrintLwqFile runs only after PrintResFile returns. If PrintResFile raises an error it
        ' does not handle itself, the lwq file is not written and control goes to ErrorHandler.
        Call PrintLwqFile(reses)

        ' Needed because the connection was opened explicitly before Fill; Fill does not close a
        ' connection it did not open.
        oleConn_Access.Close()

        ' Keeps the normal path from running into the error handler below.
        Exit Sub
' Errors that PrintResFile or PrintLwqFile do not handle themselves also land here, because they
' pass up to this method's On Error handler.
ErrorHandler:
        ' Reached from any step after On Error. The report carries the method and file name so the
        ' message points back here.
        HandleError(True, "SetupResData LUGridShp.vb " & GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, 0, 0, 0, 0)

    End Sub

End Module
