/*
 * Answers routing, access-list and VPN questions for the simulator by querying the shared OleDb
 * connection con, with table names taken from shared fields such as rdevtble, riptbl, osiptbl and
 * eiiptbl. checkfor_srcprotocol fills the shared src_prot and rout_tabl by trying several sources
 * in a fixed order. inoutboundcheckfornamedaclist and checkfor_interesting_traffic each decide
 * whether a packet may be sent. The latter chains into check_vpn_configured, conditionto_checkvpn
 * and check_dest_vpncond, which AND together the smaller lookup helpers into one boolean. Text
 * values such as "UA" and "d" act as markers for unset or excluded entries throughout.
 */
using System.Data;
using System.Data.OleDb;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CCENTDSIM
{
    internal static partial class modcon
    {
        /// <summary>
        /// Resolves a device name to a number in two steps: the first column of the device's row in
        /// rdevtble, then the second column of the eigrp_asnum row with that dev_no. Only the first
        /// row of each result is read. For example, a device row whose first column is 3, plus an
        /// eigrp_asnum row (3, 100), returns 100. Either lookup finding nothing returns 0. An
        /// unknown device still runs the second query, with dev_no=0.
        /// </summary>
        private static int fetchasnum(string devname)
        {
            OleDbCommand cmd;
            var asnum = 0;
            OleDbDataReader dr;
            var eigrp_asnum = 0;
            cmd = new OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con);
            // OleDb parameters are positional, so "?" binds to the single placeholder. A null name
            // is sent as an empty string, so it matches only a row whose name is empty.
            cmd.Parameters.AddWithValue("?", devname ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                asnum = Conversions.ToInteger(dr[0]);
            }

            dr.Close();

            // asnum is an int, so the concatenated text is always plain digits.
            cmd = new OleDbCommand("select * from eigrp_asnum where dev_no=" + Conversions.ToString(asnum), con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                eigrp_asnum = Conversions.ToInteger(dr[1]);
            }

            dr.Close();
            return eigrp_asnum;

        }

        /// <summary>
        /// Sets the shared src_prot, and rout_tabl when a table supplies the value, by trying
        /// riptbl, osiptbl, the default-route check, the static-route check and eiiptbl in that
        /// order. The riptbl lookup always runs and may overwrite src_prot. Every later step runs
        /// only while src_prot is null or empty. This method never clears src_prot, so a value
        /// already present on entry skips all the fallbacks unless riptbl replaces it.
        /// </summary>
        private static void checkfor_srcprotocol(string srcint_ip)
        {
            OleDbCommand cmd;
            bool con_to_backbone = false;
            OleDbDataReader dr;
            int int_area_num = 0;
            string int_area_type = "";

            cmd = new OleDbCommand("SELECT nw_protocol from " + riptbl + " where ip = ?  ", con);
            cmd.Parameters.AddWithValue("?", srcint_ip ?? "");
            dr = cmd.ExecuteReader();

            if (dr.HasRows)
            {
                dr.Read();
                // A protocol value of "d" counts as no match, leaving src_prot untouched so the
                // next source is tried. The false argument gives a binary, case-sensitive
                // comparison.
                if (Operators.ConditionalCompareObjectNotEqual(dr[0], "d", false))
                {
                    src_prot = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[0]));
                    rout_tabl = riptbl;
                }
            }

            dr.Close();
            if (string.IsNullOrEmpty(src_prot))
            {
                // osiptbl rows also carry area number, area type and backbone flag. They are read
                // only when the row's protocol is not "d".
                cmd = new OleDbCommand("SELECT nw_protocol,int_area_num,int_area_type,con_to_backbone from " + osiptbl + " where ip = ?  ", con);
                cmd.Parameters.AddWithValue("?", srcint_ip ?? "");
                dr = cmd.ExecuteReader();

                if (dr.HasRows)
                {
                    dr.Read();
                    if (Operators.ConditionalCompareObjectNotEqual(dr[0], "d", false))
                    {
                        src_prot = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[0]));
                        rout_tabl = osiptbl;
                        int_area_num = Conversions.ToInteger(RuntimeHelpers.GetObjectValue(dr[1]));
                        int_area_type = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                        con_to_backbone = Conversions.ToBoolean(RuntimeHelpers.GetObjectValue(dr[3]));
                    }
                }

                dr.Close();
            }

            if (string.IsNullOrEmpty(src_prot))
            {
                // The route checks take the shared deviceused rather than the interface IP. Their
                // "dr" or "sr" result becomes src_prot, and rout_tabl is left as it was.
                src_prot = checkfor_defroute(deviceused);
            }

            if (string.IsNullOrEmpty(src_prot))
            {
                src_prot = checkfor_staroute(deviceused);
            }

            if (string.IsNullOrEmpty(src_prot))
            {
                cmd = new OleDbCommand("SELECT nw_protocol from " + eiiptbl + " where ip = ?  ", con);
                cmd.Parameters.AddWithValue("?", srcint_ip ?? "");
                dr = cmd.ExecuteReader();

                if (dr.HasRows)
                {
                    dr.Read();
                    if (Operators.ConditionalCompareObjectNotEqual(dr[0], "d", false))
                    {
                        src_prot = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[0]));
                        rout_tabl = eiiptbl;
                    }
                }

                dr.Close();
            }
        }

        /// <summary>
        /// Function to check whether default route is configured
        /// </summary>
        /// <param name="dev_use">Device used</param>
        /// <returns>"dr" if default route is configured otherwise empty string</returns>
        public static string checkfor_defroute(string dev_use)
        {
            // Reads every row of rvblestble whose Config_Variable is default_gateway. Devices are
            // columns, so the value is taken from the column whose name equals dev_use. A DBNull
            // becomes "UA". If no column name matches, the value stays "" and the result is "".
            OleDbDataAdapter adp;
            string dr_state;
            var dt = new DataTable();
            string def_gw = "";
            adp = new OleDbDataAdapter(" SELECT * from " + rvblestble + " where Config_Variable = 'default_gateway' ", con);
            adp.Fill(dt);
            foreach (DataRow dr in dt.Rows)
            {
                foreach (DataColumn col in dt.Columns)
                {
                    if (col.ColumnName == dev_use)
                    {
                        // Interaction.IIf evaluates both branches before choosing, so dr[col] is
                        // read even when it is DBNull.
                        def_gw = Conversions.ToString(Interaction.IIf(Information.IsDBNull(RuntimeHelpers.GetObjectValue(dr[col])), "UA", RuntimeHelpers.GetObjectValue(dr[col])));
                        break;
                    }
                }

                // This unconditional break means only the first returned row is ever examined.
                break;
            }

            dt.Rows.Clear();

            if (def_gw != "UA" & def_gw != "NA" & def_gw != "" & def_gw != "Unassigned" & def_gw != "unassigned")
            {
                dr_state = "dr";
            }
            else
            {
                dr_state = "";
            }

            return dr_state;
        }

        /// <summary>
        /// Function to check whether static route is configured on the device
        /// </summary>
        /// <param name="dev_use">Device Used</param>
        /// <returns>"sr" is static route is configured otherwise empty string</returns>
        public static string checkfor_staroute(string dev_use)
        {
            // Finds the device's dev_no in rdevtble, then reports "sr" if any staticroutedet row
            // references that number. An unknown name leaves devid at 0, so the second query
            // searches refdev=0.
            OleDbCommand cmd;
            int devid = 0;
            OleDbDataReader dr;
            string sr_state;
            cmd = new OleDbCommand("SELECT [" + rdevtble + "].[dev_no]  FROM " + rdevtble + " where [" + rdevtble + "].[dev_name] = ? ", con);
            cmd.Parameters.AddWithValue("?", dev_use ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                devid = Conversions.ToInteger(dr[0]);
            }

            dr.Close();
            cmd = new OleDbCommand("SELECT * from staticroutedet where refdev =" + Conversions.ToString(devid), con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                sr_state = "sr";
            }
            else
            {
                sr_state = "";
            }

            dr.Close();
            return sr_state;
        }

        /// <summary>
        /// Checks whether the named access lists let the packet pass
        /// </summary>
        /// <returns>true when the packet may be sent</returns>
        private static bool inoutboundcheckfornamedaclist(string ipadd, string ipadd1, string boundtype)
        {
            // Reads only the first row of Namd_Aclist, with no filter. If its acl_name equals
            // in_acl_name, the packet starts as blocked and the detail rows decide. Otherwise the
            // method returns true without reading any detail rows. If no detail row matches the
            // addresses, the packet stays blocked.
            bool eniseq = false;
            string acl_name;
            OleDbCommand cmd;
            OleDbDataReader dr, dr1;
            string in_acl_name;
            bool pkt_send = true;
            cmd = new OleDbCommand("SELECT acl_name,in_acl_name,out_acl_name  FROM Namd_Aclist", con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                acl_name = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[0]));
                in_acl_name = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                string out_acl_Name = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                if (acl_name == in_acl_name)
                {
                    pkt_send = false;
                }
            }

            dr.Close();

            // Check for "ip" and "confproto" protocols of traffic
            // Check whether it matches to outgoing or incoming direction 
            if (pkt_send == false)
            {
                cmd = new OleDbCommand("SELECT * FROM Namd_Aclist_Det", con);
                dr = cmd.ExecuteReader();

                if (dr.HasRows)
                {
                    while (dr.Read())
                    {
                        // Each row's columns 3, 7, 4 and 8 are passed to ip_wildmask_check1 along
                        // with the shared source_ip and ipadd1. Only a row it accepts goes on to
                        // the protocol test.
                        if (ip_wildmask_check1(source_ip, ipadd1, Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[7])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[4])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[8]))))
                        {
                            // Match with ip && confprototo
                            string trans_proto = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                            cmd = new OleDbCommand("select * from Protocol_match where trans_prot=?", con);
                            cmd.Parameters.AddWithValue("?", trans_proto ?? "");
                            dr1 = cmd.ExecuteReader();
                            // The non-short-circuit & evaluates both sides. A protocol of "ip"
                            // with no Protocol_match rows matches any traffic. Any other protocol
                            // with no rows falls into the else branch, whose loop reads nothing,
                            // so eniseq stays false.
                            if ((!dr1.HasRows) & (trans_proto == "ip"))
                            {
                                eniseq = true;
                            }
                            else
                            {
                                while (dr1.Read())
                                {
                                    // A protocol matches when column 2 of any Protocol_match row
                                    // equals the first entry of the shared scmds.
                                    if (Operators.ConditionalCompareObjectEqual(scmds[0], dr1[2], false))
                                    {
                                        eniseq = true;
                                        break;
                                    }
                                }
                            }

                            dr1.Close();
                            // Column 0 being true together with a protocol match lets the packet
                            // pass. IIf here just yields eniseq.
                            if (Conversions.ToBoolean(Operators.AndObject(Operators.CompareObjectEqual(RuntimeHelpers.GetObjectValue(dr[0]), true, false), RuntimeHelpers.GetObjectValue(Interaction.IIf(eniseq==true, true, false)))))
                            {
                                pkt_send = true;
                                break;
                            }
                            else
                            {
                                // Otherwise, column 1 being true keeps the packet blocked.
                                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(RuntimeHelpers.GetObjectValue(dr[1]), true, false)))
                                {
                                    pkt_send = false;
                                    break;
                                }
                            }

                            // Whatever the flags say, the first address-matching row ends the
                            // scan. A row with neither flag true therefore leaves pkt_send false.
                            break;
                        }
                    }
                }

                dr.Close();
            }
            return pkt_send;
        }

        /// <summary>
        /// checks whether transform set name is configured with the given transformset in src device
        /// </summary>
        /// <param name="strsrctrnssetname"></param>
        /// <param name="srcdevid"></param>
        /// <returns></returns>
        private static bool check_transformsetmatch(string strsrctrnssetname, int srcdevid)
        {
            // Returns true when the device with id srcdevid has a tbl_vpntranformset_info row with
            // exactly this transform set name.
            bool functionReturnValue;
            OleDbCommand cmd;
            OleDbDataReader dr;
            cmd = new OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" + Conversions.ToString(srcdevid) + " and transformset_name=?", con);
            cmd.Parameters.AddWithValue("?", strsrctrnssetname ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                functionReturnValue = true;
            }
            else
            {
                functionReturnValue = false;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// checks whether peer address name is configured in the given source device
        /// </summary>
        /// <param name="strsrcpeeradd"></param>
        /// <param name="srcdevid"></param>
        /// <returns></returns>
        private static bool check_peeradd_match(string strsrcpeeradd, int srcdevid)
        {
            // Returns true when the device with id srcdevid has a tbl_vpninfo row whose
            // crypto_peeraddress equals the given address.
            bool functionReturnValue;
            OleDbCommand cmd;
            OleDbDataReader dr;
            cmd = new OleDbCommand("select * from tbl_vpninfo where dev_ref=" + Conversions.ToString(srcdevid) + " and crypto_peeraddress =?", con);
            cmd.Parameters.AddWithValue("?", strsrcpeeradd ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                functionReturnValue = true;
            }
            else
            {
                functionReturnValue = false;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// checks whether encrytion acl name or number is configured in the device
        /// </summary>
        /// <param name="straclname"></param>
        /// <param name="strsrcaclname"></param>
        /// <param name="devid"></param>
        /// <returns></returns>
        private static bool check_aclname_match(string straclname, string strsrcaclname, int devid)
        {
            // straclname selects the list kind: "n" searches named lists by acl_name, and "e"
            // searches extended lists by number. Any other kind, including "", returns false. The
            // two tables use different device columns, ref_dev and ref_device.
            bool functionReturnValue = false;
            OleDbCommand cmd;
            OleDbDataReader dr;
            if (straclname == "n")
            {
                cmd = new OleDbCommand("select * from Namd_Aclist where acl_name=? and ref_dev=" + Conversions.ToString(devid), con);
                cmd.Parameters.AddWithValue("?", strsrcaclname ?? "");
                dr = cmd.ExecuteReader();
                if (dr.HasRows)
                {
                    functionReturnValue = true;
                }

                dr.Close();
            }
            else if (straclname == "e")
            {
                // Conversions.ToInteger throws on non-numeric text, so an "e" list name must be
                // digits.
                int srcacl_name = Conversions.ToInteger(strsrcaclname);
                cmd = new OleDbCommand("select * from Ext_Aclist where acl_num =" + Conversions.ToString(srcacl_name) + " and ref_device =" + Conversions.ToString(devid), con);
                dr = cmd.ExecuteReader();
                if (dr.HasRows)
                {
                    functionReturnValue = true;
                }

                dr.Close();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// When interface participates in VPN configuration, we check whether interesting traffic (ip->ip of selected devices is in tunnel) 
        /// </summary>
        /// <param name="sintip">Sending interface ip</param>
        /// <param name="dip">destination ip</param>
        /// <returns>true when interesting traffic is in tunnel otherwise false</returns>

        private static bool checkfor_interesting_traffic(string sintip, string dip)
        {
            // Returns false only when the traffic is interesting and the VPN setup check fails;
            // every other path returns true. The branch is chosen by whether the source device has
            // any named-list detail rows with saddr other than 'UA', not by whether any of them
            // match. So a device with named rows that all fail the address test returns true
            // without the extended lists being consulted.
            bool functionReturnValue, interesting_traffic = false;
            OleDbCommand cmd;
            OleDbDataReader dr;
            int srcint_dev_id = 0;
            cmd = new OleDbCommand("SELECT *  FROM " + riptbl + " where [" + riptbl + "].[ip] = ? ", con);
            cmd.Parameters.AddWithValue("?", sintip ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                // Column 11 of the riptbl row gives the owning device id. It stays 0 when the IP
                // is not found.
                srcint_dev_id = Conversions.ToInteger(dr[11]);
            }

            dr.Close();

            // check whether the named access list of the device matches the traffic
            cmd = new OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" + Conversions.ToString(srcint_dev_id) + " and saddr<>'UA'", con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                while (dr.Read())
                {
                    if (ip_wildmask_check1(source_ip, dip, Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[7])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[4])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[8]))))
                    {
                        interesting_traffic = true;
                        break;
                    }
                }

                dr.Close();

                // Checking for VPN configuration
                if (interesting_traffic)
                {
                    // "n" records that a named list matched, so check_aclname_match later looks in
                    // Namd_Aclist.
                    interesting_traffic = check_vpn_configured("n", sintip, dip, srcint_dev_id);
                    if (interesting_traffic)
                    {
                        functionReturnValue = true;
                    }
                    else
                    {
                        functionReturnValue = false;
                    }
                }
                else
                {
                    functionReturnValue = true;
                }

            }

            // If interesting traffic is not found in named access lists, check for interesting traffic in extended access lists
            else if (check_interesting_traffic_inextendeacclist(srcint_dev_id, dip))
            {
                // "e" makes the later ACL-name check look in Ext_Aclist by number.
                interesting_traffic = check_vpn_configured("e", sintip, dip, srcint_dev_id);
                if (interesting_traffic)
                {
                    functionReturnValue = true;
                }
                else
                {
                    functionReturnValue = false;
                }
            }
            // if no ref acc list to the crypto map is configured then allow packet to send
            // as there may be traffic (ip->ip) given in the task description
            else
            {
                functionReturnValue = true;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// when reference acl list is configured check whether crypto map is configured with destination 
        /// </summary>
        /// <param name="straclname"></param>
        /// <param name="sintip">sending interface ipaddress</param>
        /// <param name="dip">destination interface address</param>
        /// <param name="srcintdevid">source device id</param>
        /// <returns></returns>
        private static bool check_vpn_configured(string straclname, string sintip, string dip, int srcintdevid)
        {
            // Looks up the destination device id from column 11 of the riptbl row for dip. It then
            // reads the source device's first crypto map row whose map_name is not 'UA'. Only when
            // column 1 equals column 9 does conditionto_checkvpn decide the result. When there is
            // no such row, or the columns differ, the result is true.
            int destintdevid = 0;
            bool functionReturnValue;
            OleDbCommand cmd;
            OleDbDataReader dr;
            string peer_sadd;
            string trans_setname;
            string map_name;
            cmd = new OleDbCommand("SELECT *  FROM " + riptbl + " where [" + riptbl + "].[ip] = ? ", con);
            cmd.Parameters.AddWithValue("?", dip ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                destintdevid = Conversions.ToInteger(dr[11]);
            }

            dr.Close();
            functionReturnValue = false;
            cmd = new OleDbCommand("select * from tbl_vpncryptomap_info where map_name<>'UA' and dev_ref=" + Conversions.ToString(srcintdevid), con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                map_name = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                peer_sadd = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[9]));
                if (map_name == peer_sadd)
                {
                    trans_setname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[5]));
                    // The reader is closed before conditionto_checkvpn issues its own queries on
                    // the same connection.
                    dr.Close();
                    if (conditionto_checkvpn(straclname, sintip, dip, srcintdevid, destintdevid))
                    {
                        functionReturnValue = true;
                    }
                    else
                    {
                        functionReturnValue = false;
                    }
                }
                else
                {
                    functionReturnValue = true;
                }
            }
            else
            {
                functionReturnValue = true;
            }

            return functionReturnValue;
        }

        /// <summary>
        ///  when reference acl list is configured check whether crypto map is configured with destination 
        /// </summary>
        /// <param name="straclname"></param>
        /// <param name="strsrcip"></param>
        /// <param name="strdestip"></param>
        /// <param name="srcdevid"></param>
        /// <param name="desdevid"></param>
        /// <returns></returns>
        private static bool conditionto_checkvpn(string straclname, string strsrcip, string strdestip, int srcdevid, int desdevid)
        {
            // Reads the source device's first crypto map row, without the 'UA' filter used by the
            // caller, and takes the ACL name (column 4), map name (1), peer address (2) and
            // transform set (3). All five checks must pass. Because & does not short-circuit,
            // every helper and its queries run even after one check fails. A transform set or peer
            // address that is "" or "UA" fails at once. For example, a peer "UA" gives false
            // whatever the other checks return.
            bool functionReturnValue;
            bool aclnamematch, peeraddnamematch, peeraddmatchdest, transfmsetmatch;
            OleDbCommand cmd = new OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" + Conversions.ToString(srcdevid), con);
            OleDbDataReader dr = cmd.ExecuteReader();
            if (dr.HasRows == true)
            {
                dr.Read();
                string str_aclname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[4]));
                string str_peeradd;
                string str_mapname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                string str_peeraddforsend = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                string str_transfmsetname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3]));
                str_peeradd = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[5]));
                // check src config
                aclnamematch = check_aclname_match(straclname, str_aclname, srcdevid);
                if (!((str_transfmsetname == "" | str_transfmsetname == "UA")))
                {
                    transfmsetmatch = check_transformsetmatch(str_transfmsetname, srcdevid);
                }
                else
                {
                    transfmsetmatch = false;
                }

                if (!((str_peeraddforsend == "" | str_peeraddforsend == "UA")))
                {
                    peeraddnamematch = check_peeradd_match(str_peeraddforsend, srcdevid);
                }
                else
                {
                    peeraddnamematch = false;
                }

                // The destination device id is passed in check_peeraddress_withdest's devid slot.
                // That function therefore scans the destination device's interfaces and crypto
                // map.
                peeraddmatchdest = check_peeraddress_withdest(str_peeraddforsend, desdevid, srcdevid);

                // Check destination host config
                bool dest_ok;
                // The source map name is passed on so the destination's map name can be required
                // to equal it.
                dest_ok = check_dest_vpncond(srcdevid, desdevid, strdestip, strsrcip, str_mapname);

                if (aclnamematch & peeraddnamematch & transfmsetmatch & dest_ok & peeraddmatchdest)
                {
                    functionReturnValue = true;
                }
                else
                {
                    functionReturnValue = false;
                }
            }
            else
            {
                functionReturnValue = false;
            }

            dr.Close();
            return functionReturnValue;
        }
        /// <summary>
        /// checks wheter isakmppolicy & transformset exist on the device where acl's are referenced
        /// </summary>
        /// <param name="strsrcip"></param>
        /// <param name="strdestip"></param>
        /// <param name="srcdevid"></param>
        /// <param name="desdevid"></param>
        /// <returns></returns>
        private static bool check_dest_vpncond(int srcdevid, int desdevid, string strdestip, string strsrcip, string strsrcmapname)
        {
            // Mirrors the source-side check from the destination's point of view. The destination
            // interface address comes from fetchipaddress_from_etheriplist_table, and the address
            // test runs in the reverse direction: des_int_ip with strsrcip. inter_t records which
            // list kind matched, "n" or "e". As on the source side, named-list rows that exist but
            // all fail the test give false without trying extended lists.
            bool functionReturnValue;
            bool aclnamematch, peeraddnamematch, peeraddmatchsrc, isakmppolicymatch, transfmsetmatch;
            string inter_t = "";
            string des_int_ip = fetchipaddress_from_etheriplist_table(strdestip);
            OleDbCommand cmd;
            OleDbDataReader dr;
            functionReturnValue = false;
            // check in namedacl list, if acl contains 'ip host <source ip> any'
            cmd = new OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" + Conversions.ToString(desdevid) + " and saddr<>'UA'", con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                while (dr.Read())
                {
                    if (ip_wildmask_check1(des_int_ip, strsrcip, Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[7])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[4])), Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[8]))))
                    {
                        functionReturnValue = true;
                        inter_t = "n";
                        break;
                    }
                }

                dr.Close();
            }
            else if (check_interesting_traffic_inextendeacclist1(desdevid, strsrcip, des_int_ip))
            {
                inter_t = "e";
                functionReturnValue = true;
            }
            else
            {
                functionReturnValue = false;
            }

            if (functionReturnValue)
            {
                // Only the first crypto map row of the destination device with a real map_name is
                // used.
                cmd = new OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" + Conversions.ToString(desdevid) + " and map_name<>'UA' ", con);
                dr = cmd.ExecuteReader();
                string straclname;
                string str_aclname;
                string str_mapname;
                string str_peeradd;
                string str_transfmsetname;
                string str_peeraddforsend;
                if (dr.HasRows == true)
                {
                    dr.Read();
                    str_aclname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[4]));
                    str_mapname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                    str_peeraddforsend = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                    str_transfmsetname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3]));
                    str_peeradd = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[5]));
                    straclname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[9]));
                    // Column 1 must equal column 9 of the same row; otherwise the destination
                    // check fails.
                    if (str_mapname != straclname)
                    {
                        functionReturnValue = false;
                    }
                    else
                    {
                        aclnamematch = check_aclname_match(inter_t, str_aclname, desdevid);
                        if (!((str_peeraddforsend == "" | str_peeraddforsend == "UA")))
                        {
                            peeraddnamematch = check_peeradd_match(str_peeraddforsend, desdevid);
                        }
                        else
                        {
                            peeraddnamematch = false;
                        }

                        // The source device id goes into devid, so the peer address is matched
                        // against the source device's interfaces.
                        peeraddmatchsrc = check_peeraddress_withsrc(str_peeraddforsend, srcdevid, desdevid);

                        // Check isakmppolicy encryption values

                        isakmppolicymatch = check_isakmppolicy(srcdevid, desdevid);

                        // check transformset encryption values in both src & dest hosts
                        if (!((str_transfmsetname == "" | str_transfmsetname == "UA")))
                        {
                            transfmsetmatch = check_transformset(srcdevid, desdevid);
                        }
                        else
                        {
                            transfmsetmatch = false;
                        }

                        // All checks are ANDed without short-circuit. str_mapname == strsrcmapname
                        // binds before &, so both ends must use the same map name, for example
                        // "MAP1" on each.
                        if (isakmppolicymatch & transfmsetmatch & aclnamematch & peeraddnamematch & transfmsetmatch & str_mapname == strsrcmapname & peeraddmatchsrc)
                        {
                            functionReturnValue = true;
                        }
                        else
                        {
                            functionReturnValue = false;
                        }
                    }
                }
                else
                {
                    functionReturnValue = false;
                }
            }

            return functionReturnValue;
        }

        /// <summary>
        ///  check whether peer address name is configured in the given source device
        /// </summary>
        /// <param name="strpeeradd"></param>
        /// <param name="devid"></param>
        /// <param name="devid1"></param>
        /// <returns></returns>
        private static bool check_peeraddress_withsrc(string strpeeradd, int devid, int devid1)
        {
            // Scans every riptbl row of device devid whose next_hopip differs from the shared
            // source_ip. It returns true when a row's ip equals strpeeradd and its int_name
            // matches the device's crypto map interface. For example, "fastethernet0/0" and
            // "FastEthernet0/0" match after UCase. The crypto map interface is re-read for each
            // row.
            bool functionReturnValue;
            OleDbCommand cmd;
            OleDbDataReader dr, dr1;
            string intname;
            string strintname = "";
            string strnxthopip;
            cmd = new OleDbCommand("select ip,int_name from " + riptbl + " where next_hopip<>? and ref=" + Conversions.ToString(devid), con);
            cmd.Parameters.AddWithValue("?", source_ip ?? "");
            dr = cmd.ExecuteReader();
            functionReturnValue = false;
            while (dr.Read())
            {
                strnxthopip = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[0]));
                intname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                cmd = new OleDbCommand("select int_name from tbl_vpncryptomap_info where dev_ref=" + Conversions.ToString(devid), con);
                dr1 = cmd.ExecuteReader();
                if (dr1.HasRows)
                {
                    dr1.Read();
                    // With no crypto map row, strintname keeps its earlier value, which is "" on
                    // the first pass. Only an interface named "" could then match.
                    strintname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr1[0]));
                }

                dr1.Close();
                if ((strpeeradd == strnxthopip) & (Strings.UCase(intname) == Strings.UCase(strintname)))
                {
                    functionReturnValue = true;
                    break;
                }
            }

            dr.Close();
            return functionReturnValue;
        }

        /// <summary>
        ///  check whether peer address name is configured in the given destination device
        /// </summary>
        /// <param name="strpeeradd"></param>
        /// <param name="devid"></param>
        /// <param name="devid1"></param>
        /// <returns></returns>
        private static bool check_peeraddress_withdest(string strpeeradd, int devid, int devid1)
        {
            // Works the same way as check_peeraddress_withsrc, except that rows whose next_hopip
            // equals the shared des_ip1 are skipped instead.
            bool functionReturnValue;
            OleDbCommand cmd;
            OleDbDataReader dr, dr1;
            string intname;
            string strintname = "";
            string strnxthopip;
            cmd = new OleDbCommand("select ip,int_name from " + riptbl + " where next_hopip<>? and ref=" + Conversions.ToString(devid), con);
            cmd.Parameters.AddWithValue("?", des_ip1 ?? "");
            dr = cmd.ExecuteReader();
            functionReturnValue = false;
            while (dr.Read())
            {
                strnxthopip = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[0]));
                intname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                cmd = new OleDbCommand("select int_name from tbl_vpncryptomap_info where dev_ref=" + Conversions.ToString(devid), con);
                dr1 = cmd.ExecuteReader();
                if (dr1.HasRows)
                {
                    dr1.Read();
                    strintname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr1[0]));
                }

                dr1.Close();
                if ((strpeeradd == strnxthopip) & (Strings.UCase(intname) == Strings.UCase(strintname)))
                {
                    functionReturnValue = true;
                    break;
                }
            }

            dr.Close();
            return functionReturnValue;
        }

        /// <summary>
        ///  checks whether transform set name is configured with the given transformset in src & dest devices
        /// </summary>
        /// <param name="srcdevid"></param>
        /// <param name="desdevid"></param>
        /// <returns></returns>
        private static bool check_transformset(int srcdevid, int desdevid)
        {
            // Reads the first tbl_vpntranformset_info row of each device and requires columns 1, 2
            // and 3 to be equal pairwise. For example, source and destination rows both holding
            // ("TS1", "esp-aes", "esp-sha") in those columns give true. A device with no row keeps
            // "" in all three, so two devices that both lack rows also compare equal and return
            // true.
            bool functionReturnValue;
            OleDbCommand cmd;
            string str_desmd5, str_despreshared, str_decrypt;
            OleDbDataReader dr;
            string str_srcdecrypt, str_srcmd5, str_srcpreshared;
            string straclname = "";
            str_srcpreshared = "";
            str_srcdecrypt = "";
            str_srcmd5 = "";
            str_desmd5 = "";
            str_despreshared = "";
            str_decrypt = "";
            cmd = new OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" + Conversions.ToString(srcdevid), con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                straclname = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                str_srcpreshared = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                str_srcdecrypt = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3]));
            }

            dr.Close();
            cmd = new OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" + Conversions.ToString(desdevid), con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                str_decrypt = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[1]));
                str_despreshared = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[2]));
                str_desmd5 = Conversions.ToString(RuntimeHelpers.GetObjectValue(dr[3]));
            }

            dr.Close();
            if (straclname == str_decrypt & str_srcpreshared == str_despreshared & str_srcdecrypt == str_desmd5)
            {
                functionReturnValue = true;
            }
            else
            {
                functionReturnValue = false;
            }

            return functionReturnValue;
        }
    }
}
