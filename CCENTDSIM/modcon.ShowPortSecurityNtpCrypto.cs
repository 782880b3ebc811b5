/*
 * Builds text that mimics device show-command output from an OLE DB database, covering NTP
 * associations, IPv6 static routes, syslog settings, switch port-security summary and per-port
 * detail, IPsec SAs and ISAKMP SAs. Each display method finds the current device from the shared
 * deviceused field, runs queries over the shared connection con, and writes its finished text into
 * the shared buffer1 field, replacing what was there. The fetch helpers each open one reader or
 * adapter fill, read at most the first matching row, and return a string or number. Stored values
 * of "UA" or an empty string are treated as not configured throughout.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.OleDb;

using System.Management;
using AxAcroPDFLib;
using System.Windows.Forms;
using CCENTDSIM;
using System.Net.NetworkInformation;
using CiscoConfProfCCENT;
using dllfornetdes;
using ll = CiscoConfProfCCENT.Deservime;
using ll1 = CiscoConfProfCCENT.modulenow;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CCENTDSIM {
    sealed partial class modcon {

        /// <summary>
        /// Lists NTP associations for the current device. Each tbl_ntp row gives a server address
        /// in column 0, and helpers turn that into a stratum and a reference-clock string. Only
        /// servers for which route_ping succeeds get a line.
        /// </summary>
        private static void procto_disp_ntpdet() {
            OleDbCommand cmd = null;
            OleDbDataReader dr = null;
            int devnum;
            int stratum_num;
            int intntprefdev, intlen;
            string strntpserv_ip;
            string strnxtout;
            string buffer2 = "";
            string strheader = "";
            // The same devnum serves as the tbl_ntp ref key and as the riptbl ref key used later
            // in fetch_deviceipaddress_forntp.
            devnum = functoret_devnumfrom_routdevtable(deviceused);
            // The header spacing sets the column starts that the padding arithmetic below lines up
            // with: a 20-character address column, then an 18-character ref clock column.
            strheader = "address" + Strings.Space(13) + "ref clock" + Strings.Space(9) + "st   when  poll  reach  delay  offset  disp\r\n";
            cmd = new OleDbCommand("select * from tbl_ntp where ref=" + Conversions.ToString(devnum), con);
            dr = cmd.ExecuteReader();
            // This reader stays open while the helper calls below open and close their own readers
            // on the same connection.
            while (dr.Read()) {
                strntpserv_ip = Conversions.ToString(dr[0]);
                // The server address is resolved to the device that owns it, and that device's own
                // tbl_ntp row supplies the stratum.
                intntprefdev = fetch_devid_forntpipaddress(strntpserv_ip);
                stratum_num = fetch_stratum_forntpmaster(intntprefdev);
                // fetch_stratum_forntpmaster returns 0 when the server's device has no tbl_ntp
                // row, for example when no riptbl entry matched and the device id was 0. In that
                // case the stratum shown is 7.
                if (stratum_num == 0) {
                    stratum_num = 7;
                }
                strnxtout = fetch_deviceipaddress_forntp(devnum, strntpserv_ip);
                // start_dev and src_dev are shared fields, and both are set to the current device
                // on every pass, before route_ping runs.
                start_dev = deviceused;
                src_dev = deviceused;
                intlen = checked(Strings.Len(strntpserv_ip) + 2);
                // Rows with an empty or "UA" address produce no line and are not pinged.
                if (Operators.CompareString(strntpserv_ip, "", false) != 0 && Operators.CompareString(strntpserv_ip, "UA", false) != 0) {
                    ping_success = route_ping(strntpserv_ip);
                    if (ping_success) {
                        // The reference clock is padded to 18 characters and the stratum to 5.
                        buffer2 = buffer2 + "*~" + strntpserv_ip + Strings.Space(checked(20 - intlen)) + strnxtout + Strings.Space(checked(18 - Strings.Len(strnxtout))) + Conversions.ToString(stratum_num) + Strings.Space(checked(5 - Strings.Len(Conversions.ToString(stratum_num)))) + "-     -     -      -      -       -\r\n";
                    }
                }
            }
            dr.Close();
            // The legend line is added only when at least one server line was produced. The header
            // is always present.
            buffer1 = strheader + buffer2 + (buffer2 != "" ? "* master (synced)   # master (unsynced)" : "") + "\r\n";

        }
        /// <summary>
        /// Returns column 1 of the first tbl_ntp row for the given device id, or 0 when there is no
        /// row.
        /// </summary>
        private static int fetch_stratum_forntpmaster(int intdevid) {
            OleDbCommand cmd = new OleDbCommand("select * from tbl_ntp where ref=" + Conversions.ToString(intdevid), con);
            OleDbDataReader dr = cmd.ExecuteReader();
            int functoret = default;
            int intstratum = default;
            if (dr.HasRows) {
                dr.Read();
                intstratum = Conversions.ToInteger(dr[1]);
            }
            dr.Close();
            functoret = intstratum;
            return functoret;
        }
        /// <summary>
        /// Finds the riptbl row whose ip column equals the given address and returns its column 11
        /// as a device id. Returns 0 when nothing matches.
        /// </summary>
        private static int fetch_devid_forntpipaddress(string strservipadd) {
            OleDbCommand cmd = default;
            OleDbDataReader dr = default;
            int functoret = default;
            int intdevid = 0;
            // OleDbCommand binds ? placeholders by position, so the "@ip" name in the next line
            // does not take part in matching. A null argument is sent as an empty string.
            cmd = new OleDbCommand("select * from " + riptbl + " where ip=?", con);
            cmd.Parameters.AddWithValue("@ip", strservipadd ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                intdevid = Conversions.ToInteger(dr[11]);
            }
            dr.Close();
            functoret = intdevid;
            return functoret;
        }
        /// <summary>
        /// Returns column 3 of the first riptbl row for this device whose next_hopip equals the NTP
        /// server address. The NTP display prints this as the ref clock. Returns an empty string
        /// when there is no such route.
        /// </summary>
        private static string fetch_deviceipaddress_forntp(int intdevid, string strnxthopip) {
            OleDbCommand cmd = default;
            OleDbDataReader dr = default;
            string functoret = default;
            string strnxtout = "";
            cmd = new OleDbCommand("select * from " + riptbl + " where ref=" + Conversions.ToString(intdevid) + " and next_hopip=?", con);
            cmd.Parameters.AddWithValue("@next_hopip", strnxthopip ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                strnxtout = Conversions.ToString(dr[3]);
            }
            dr.Close();
            functoret = strnxtout;
            return functoret;
        }
        /// <summary>
        /// Shows the IPv6 static routes of the current device, two lines per route.
        /// </summary>
        private static void procto_disp_ipv6staticroute() {
            OleDbCommand cmd = null;
            string desservaddr;
            string strprefix_len;
            OleDbDataReader dr = null;
            int devnum;
            string str_inftout, strnxtop_ip;
            string buffer2 = "";
            devnum = functoret_devnumfrom_routdevtable(deviceused);
            cmd = new OleDbCommand("select * from ipv6_static_route where refdev=" + Conversions.ToString(devnum), con);
            dr = cmd.ExecuteReader();
            while (dr.Read()) {
                // The row supplies prefix/length in column 5, exit interface in column 3 and
                // next-hop address in column 6. Column 1 is read but not printed.
                strprefix_len = Conversions.ToString(dr[5]);
                desservaddr = Conversions.ToString(dr[1]);
                str_inftout = Conversions.ToString(dr[3]);
                strnxtop_ip = Conversions.ToString(dr[6]);
                // A set next hop takes priority. A route with both a next hop and an interface is
                // shown only with "via <next hop>".
                if (Operators.CompareString(strnxtop_ip, "", false) != 0 && Operators.CompareString(strnxtop_ip, "UA", false) != 0) {
                    buffer2 = buffer2 + "S " + strprefix_len + " [1/0]\r\nvia " + strnxtop_ip + "\r\n";
                } else if (Operators.CompareString(str_inftout, "", false) != 0 && Operators.CompareString(str_inftout, "UA", false) != 0) {
                    // The exit-interface form is used only when there is no usable next hop. The
                    // interface name passes through functocheck_waninterfaces before it is
                    // printed. Rows where neither value is set add nothing.
                    str_inftout = functocheck_waninterfaces(str_inftout);
                    buffer2 = buffer2 + "S " + strprefix_len + " [1/0]\r\nvia " + str_inftout + ", directly connected\r\n";
                }
            }
            dr.Close();
            // With no routes, buffer1 holds only a line break.
            buffer1 = buffer2 + "\r\n";
        }
        /// <summary>
        /// Shows syslog settings from the first syslog_info row of the current device. Several
        /// lines are fixed text: buffer size 500, history 1, console enabled and session enabled.
        /// </summary>
        private static void proctodisp_syslogmessage() {
            bool enablect, tstap;
            OleDbCommand cmd = null;
            string log_buffr_size;
            int devnum = functoret_devnumfrom_routdevtable(deviceused);
            OleDbDataReader dr = null;
            string srvserty, srvfac, trapstatus;
            string buffer2 = "";
            cmd = new OleDbCommand("select * from syslog_info where ref=" + Conversions.ToString(devnum), con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                // The row holds an enable flag in column 0, a logging size in column 1, severity
                // in column 2, facility in column 3 and a timestamp flag in column 4. Column 0
                // feeds trapstatus, which does not appear in the output.
                enablect = Conversions.ToBoolean(dr[0]);
                log_buffr_size = Conversions.ToString(dr[1]);
                tstap = Conversions.ToBoolean(dr[4]);
                srvserty = Conversions.ToString(dr[2]);
                srvfac = Conversions.ToString(dr[3]);
                string hstsz;
                string logserv;
                if (enablect) {
                    trapstatus = "enabled";
                } else {
                    trapstatus = "disabled";
                }
                if (tstap) {
                    hstsz = "enabled";
                } else {
                    hstsz = "disabled";
                }
                // Unset severity and facility fall back to displayed defaults.
                if (Operators.CompareString(srvserty, "UA", false) == 0) {
                    srvserty = "informational(6)";
                }
                if (Operators.CompareString(srvfac, "UA", false) == 0) {
                    srvfac = "local7";
                }
                // The stored size decides the "Logging server" line. "UA" shows it as disabled,
                // and any other value such as 4096 shows "enabled {4096}".
                if (Operators.CompareString(log_buffr_size, "UA", false) == 0) {
                    logserv = "disabled";
                } else {
                    logserv = "enabled {" + log_buffr_size + "}";
                }
                buffer2 = "Logging buffer size     : 500\r\ntimestamp option        : " + hstsz + "\r\nLogging history size    : 1\r\nLogging console         : enabled\r\nLogging server          : " + logserv + "\r\nServer facility         : " + srvfac + "\r\nServer severity         : " + srvserty + "\r\nCurrent Logging Session : enabled";
            }
            dr.Close();
            // When the device has no syslog_info row, buffer1 holds only a line break.
            buffer1 = buffer2 + "\r\n";
        }
        /// <summary>
        /// Places the per-port rows from fetch_portsecuritydet between a fixed header and a fixed
        /// footer. The footer totals are constant text.
        /// </summary>
        private static void disp_switchportsecurity() {
            string out_str;
            string strmsg = fetch_portsecuritydet();
            out_str = "Secure Port   MaxSecureAddr  CurrentAddr  SecurityViolation  Security Action  \r\n" + Strings.Space(17) + "(Count)" + Strings.Space(7) + "(Count)" + Strings.Space(11) + "(Count)\r\n-------------------------------------------------------------------------------\r\n" + strmsg + "\r\n-------------------------------------------------------------------------------\r\nTotal Addresses in System (excluding one mac per port)     : 0\r\nMax Addresses limit in System (excluding one mac per port) : 1024";
            buffer1 = out_str + "\r\n";
        }
        /// <summary>
        /// Builds one summary row for each of ports 1 to 12 that has port security set to "enable".
        /// The setting is stored in rvblestble as a row keyed by Config_Variable, with one column
        /// per device. The column whose name matches deviceused (compared case-insensitively) holds
        /// this device's value.
        /// </summary>
        private static string fetch_portsecuritydet() {
            string functoret = default;
            OleDbDataAdapter adpt = default;
            DataTable dt = new DataTable();
            string intmaxval, mac_addrcnt;
            int intportnum;
            string strmsg = "";
            intportnum = 1;
            do {
                string str_fastepernet, out_act;
                string csi_itmacc;
                str_fastepernet = "FastEthernet0/" + Conversions.ToString(intportnum) + "_security";
                // The config-variable name is placed directly into the SQL text. It is built only
                // from the fixed prefix and the loop counter.
                adpt = new OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = '" + str_fastepernet + "' ", con);
                {
                    var withBlock = dt.Rows;
                    var withBlock1 = dt.Columns;
                    // The same DataTable is filled on every pass. Fill adds rows under the columns
                    // already created, and only the rows are cleared afterwards.
                    adpt.Fill(dt);
                    foreach (DataRow drt in withBlock) {
                        foreach (DataColumn dct in withBlock1) {
                            if (Strings.StrComp(dct.ColumnName, deviceused, Microsoft.VisualBasic.CompareMethod.Text) == 0) {
                                csi_itmacc = Conversions.ToString(drt[dct]);
                                // Any value other than exactly "enable" leaves the column loop
                                // without adding a line, so the port is skipped.
                                if (Operators.CompareString(csi_itmacc, "enable", false) != 0)
                                    break;
                                out_act = fetch_switch_violationmode(intportnum);
                                intmaxval = fetch_switch_maxmacaddr(intportnum);
                                mac_addrcnt = fetch_current_macaddr(intportnum);
                                // Column widths are 8, 15, 14 and 19. For port 1 with max "2" and
                                // current "1", the line is 6 spaces, "Fa0/1", 7 spaces, "2", 14
                                // spaces, "1", 13 spaces, "0", 18 spaces, then the violation
                                // action. The violation count is always "0".
                                strmsg = strmsg + Strings.Space(6) + "Fa0/" + Conversions.ToString(intportnum) + Strings.Space(checked(8 - Strings.Len(Conversions.ToString(intportnum)))) + intmaxval + Strings.Space(checked(15 - Strings.Len(intmaxval))) + mac_addrcnt + Strings.Space(checked(14 - Strings.Len(mac_addrcnt))) + "0" + Strings.Space(checked(19 - Strings.Len("0"))) + out_act + "\r\n";
                                break;
                            }
                        }
                        // Only the first returned row is examined.
                        break;
                    }
                }
                // Clearing is required because only the first row is read. Without it, port 1's
                // row would stay first and every later port would show port 1's setting.
                dt.Rows.Clear();
                intportnum = checked(intportnum + 1);
            }
            while (intportnum <= 12);
            functoret = strmsg;
            return functoret;
        }
        /// <summary>
        /// Returns "1" when the port_security row for this device and port "0/N" has a value in
        /// column 1, and "0" otherwise. The row is matched on the ref column, while the detail
        /// helpers below match on ref_dev.
        /// </summary>
        private static string fetch_current_macaddr(int inti) {
            OleDbCommand cmd = default;
            int intdevref;
            OleDbDataReader dr = default;
            string functoret;
            string strmacaddr = "";
            string strportnum = "0/" + Conversions.ToString(inti);
            intdevref = functoret_finddeviceid();
            cmd = new OleDbCommand("select * from port_security where ref=" + Conversions.ToString(intdevref) + " and port='" + strportnum + "'", con);
            dr = cmd.ExecuteReader();
            if (dr.HasRows)
            {
                dr.Read();
                strmacaddr = Conversions.ToString(dr[1]);
            }
            dr.Close();
            if (Operators.CompareString(strmacaddr, "UA", false) != 0 && Operators.CompareString(strmacaddr, "", false) != 0) {
                strmacaddr = "1";
            } else {
                strmacaddr = "0";
            }
            functoret = strmacaddr;
            return functoret;
        }
        /// <summary>
        /// Shows the port-security detail for one port. portnum must contain a "/" because the part
        /// after the first slash is the port number, so "0/5" gives 5. The full string, such as
        /// "0/5", is passed to the MAC-count helpers as the port column value.
        /// </summary>
        private static void disp_switch_portsecurity_interfacedet(string portnum) {
            int intportnum;
            string out_str = "";
            string[] splt_strings = Strings.Split(portnum, "/");
            intportnum = Conversions.ToInteger(splt_strings[1]);
            string got_confmacaddr, stickycount;
            string out_action = fetch_switch_violationmode(intportnum);
            string intmaxval, cur_stu;
            intmaxval = fetch_switch_maxmacaddr(intportnum);
            string getms;
            getms = fetch_portsecuritystatus(intportnum);
            string out_ms;
            out_ms = getms;
            // Only the exact stored value "enable" is shown as Enabled. Empty, "UA" and any other
            // value are shown as Disabled.
            if (Operators.CompareString(out_ms, "enable", false) == 0) {
                out_ms = "Enabled";
            } else {
                out_ms = "Disabled";
            }
            cur_stu = fetch_totmacaddr(portnum);
            got_confmacaddr = fetch_confmacaddr(portnum);
            stickycount = fetch_stickymacaddr(portnum);
            // Port status, aging, last source address and violation count are fixed text. Only
            // security state, violation mode, maximum, total, configured and sticky counts come
            // from the database.
            out_str = "Port Security" + Strings.Space(15) + ":  " + out_ms + "\r\nPort Status" + Strings.Space(17) + ":  Secure - Down\r\nViolation Mode" + Strings.Space(14) + ":  " + out_action + "\r\nAging Time" + Strings.Space(18) + ":  0 mins\r\nAging Type" + Strings.Space(18) + ":  Absolute\r\nSecureStatic Address Aging  :  Disabled\r\nMaximum MAC Addresses" + Strings.Space(7) + ":  " + intmaxval + "\r\nTotal MAC Addresses" + Strings.Space(9) + ":  " + cur_stu + "\r\nConfigured MAC Addresses" + Strings.Space(4) + ":  " + got_confmacaddr + "\r\nSticky MAC Addresses" + Strings.Space(8) + ":  " + stickycount + "\r\nLast SourceAddress" + Strings.Space(10) + ":  0000.0000.0000\r\nSecurity Violation Count" + Strings.Space(4) + ":  0";
            buffer1 = out_str + "\r\n";
        }
        /// <summary>
        /// Returns "1" when column 2 of the matching port_security row holds a value, and "0" when
        /// it is empty, "UA" or no row exists.
        /// </summary>
        private static string fetch_stickymacaddr(string strport) {
            OleDbCommand cmd = default;
            int intdevref;
            OleDbDataReader dr = default;
            string functoret = default;
            int intavl;
            var stk_macaddr = "";
            string str_cfmc = "";
            intavl = 0;
            intdevref = functoret_finddeviceid();
            cmd = new OleDbCommand("select * from port_security where ref_dev=" + Conversions.ToString(intdevref) + " and port=?", con);
            cmd.Parameters.AddWithValue("@port", strport ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                stk_macaddr = Conversions.ToString(dr[2]);
            }
            dr.Close();
            if (Operators.CompareString(stk_macaddr, "UA", false) != 0 && Operators.CompareString(stk_macaddr, "", false) != 0) {
                intavl = checked(intavl + 1);
            } else {
                intavl = 0;
            }
            str_cfmc = Conversions.ToString(intavl);
            functoret = str_cfmc;
            return functoret;
        }
        /// <summary>
        /// Returns "1" when column 1 of the matching port_security row holds a value, and "0"
        /// otherwise.
        /// </summary>
        private static string fetch_confmacaddr(string strport) {
            OleDbCommand cmd = default;
            int intdevref;
            OleDbDataReader dr = default;
            string functoret = default;
            int intavl;
            string cfg_macaddr = "";
            string str_cfmc = "";
            intavl = 0;
            intdevref = functoret_finddeviceid();
            cmd = new OleDbCommand("select * from port_security where ref_dev=" + Conversions.ToString(intdevref) + " and port=?", con);
            cmd.Parameters.AddWithValue("@port", strport ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                cfg_macaddr = Conversions.ToString(dr[1]);
            }
            dr.Close();
            if (Operators.CompareString(cfg_macaddr, "UA", false) != 0 && Operators.CompareString(cfg_macaddr, "", false) != 0) {
                intavl = 1;
            } else {
                intavl = 0;
            }
            str_cfmc = Conversions.ToString(intavl);
            functoret = str_cfmc;
            return functoret;
        }
        /// <summary>
        /// Counts the configured address in column 1 and the sticky address in column 2 of one row.
        /// The result is "0", "1" or "2", so both set gives "2".
        /// </summary>
        private static string fetch_totmacaddr(string strport) {
            OleDbCommand cmd = default;
            int intdevref;
            OleDbDataReader dr = default;
            string functoret = default;
            int intavl;
            var cfg_macaddr = "";
            string stk_macaddr = "";
            string str_cfmc = "";
            intavl = 0;
            intdevref = functoret_finddeviceid();
            cmd = new OleDbCommand("select * from port_security where ref_dev=" + Conversions.ToString(intdevref) + " and port=?", con);
            cmd.Parameters.AddWithValue("@port", strport ?? "");
            dr = cmd.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                cfg_macaddr = Conversions.ToString(dr[1]);
                stk_macaddr = Conversions.ToString(dr[2]);
            }
            dr.Close();
            // The configured check sets the count to 0 or 1 before the sticky check can add one
            // more.
            if (Operators.CompareString(cfg_macaddr, "UA", false) != 0 && Operators.CompareString(cfg_macaddr, "", false) != 0) {
                intavl = 1;
            } else {
                intavl = 0;
            }
            if (Operators.CompareString(stk_macaddr, "UA", false) != 0 && Operators.CompareString(stk_macaddr, "", false) != 0) {
                intavl = checked(intavl + 1);
            }
            str_cfmc = Conversions.ToString(intavl);
            functoret = str_cfmc;
            return functoret;
        }
        /// <summary>
        /// Reads this device's column from the "FastEthernet0/N_sec_max" row in rvblestble. Returns
        /// an empty string when there is no row or no column name matches deviceused.
        /// </summary>
        private static string fetch_switch_maxmacaddr(int inti) {
            OleDbDataAdapter adpt = default;
            DataTable dt = new DataTable();
            string functoret;
            string intmaxval = "";
            string str_fastecvalues = "FastEthernet0/" + Conversions.ToString(inti) + "_sec_max";
            {
                var withBlock1 = dt.Rows;
                var withBlock2 = dt.Columns;
                adpt = new OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = '" + str_fastecvalues + "' ", con);
                adpt.Fill(dt);
                foreach (DataRow drt in withBlock1) {
                    foreach (DataColumn dct in withBlock2) {
                        if (Strings.StrComp(dct.ColumnName, deviceused, Microsoft.VisualBasic.CompareMethod.Text) == 0) {
                            intmaxval = Conversions.ToString(drt[dct]);
                            break;
                        }
                    }
                    break;
                }
            }
            functoret = intmaxval;
            return functoret;
        }
        /// <summary>
        /// Same lookup as the maximum-address helper, using the "FastEthernet0/N_sec_violat_mode"
        /// row. The stored value is returned unchanged as the violation action text.
        /// </summary>
        private static string fetch_switch_violationmode(int inti) {
            OleDbDataAdapter adpt = default;
            DataTable dt = new DataTable();
            string functoret;
            string got_action;
            string out_action = "";
            string str_fastecvalues = "FastEthernet0/" + Conversions.ToString(inti) + "_sec_violat_mode";
            {
                var withBlock1 = dt.Rows;
                var withBlock2 = dt.Columns;
                adpt = new OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = '" + str_fastecvalues + "' ", con);
                adpt.Fill(dt);
                foreach (DataRow drt in withBlock1) {
                    foreach (DataColumn dct in withBlock2) {
                        if (Strings.StrComp(dct.ColumnName, deviceused, Microsoft.VisualBasic.CompareMethod.Text) == 0) {
                            got_action = Conversions.ToString(drt[dct]);
                            out_action = got_action;
                            break;
                        }
                    }
                    break;
                }
            }
            functoret = out_action;
            return functoret;
        }
        /// <summary>
        /// Same lookup using the "FastEthernet0/N_security" row. The raw stored value is returned,
        /// and the caller compares it with "enable".
        /// </summary>
        private static string fetch_portsecuritystatus(int intportnum) {
            OleDbDataAdapter adpt = default;
            DataTable dt = new DataTable();
            string functoret;
            string intportval = "";
            string str_fastecvalues = "FastEthernet0/" + Conversions.ToString(intportnum) + "_security";
            {
                var withBlock1 = dt.Rows;
                var withBlock2 = dt.Columns;
                adpt = new OleDbDataAdapter("select * from " + rvblestble + " where Config_Variable = '" + str_fastecvalues + "' ", con);
                adpt.Fill(dt);
                foreach (DataRow drt in withBlock1) {
                    foreach (DataColumn dct in withBlock2) {
                        if (Strings.StrComp(dct.ColumnName, deviceused, Microsoft.VisualBasic.CompareMethod.Text) == 0) {
                            intportval = Conversions.ToString(drt[dct]);
                            break;
                        }
                    }
                    break;
                }
            }
            functoret = intportval;
            return functoret;
        }
        /// <summary>
        /// Shows an IPsec SA block for the first tbl_vpncryptomap_info row of the current device.
        /// That row supplies the map tag in column 1, the remote peer in column 2, the interface in
        /// column 5 and the local address in column 8. The SPI, MTU and flags lines are fixed text.
        /// </summary>
        private static void proctodisp_cryptoipsecsainfo() {
            OleDbCommand cmdesp_enc = null;
            int devnum = functoret_devnumfrom_routdevtable(deviceused);
            OleDbDataReader dr = null;
            string curr_pee, cry_locmap, map_tag, remote_peer, acldet;
            cry_locmap = "";
            curr_pee = "";
            remote_peer = "";
            map_tag = "";
            string toshw = "";
            string str_iftout = "";
            cmdesp_enc = new OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" + Conversions.ToString(devnum), con);
            dr = cmdesp_enc.ExecuteReader();
            if (dr.HasRows) {
                dr.Read();
                curr_pee = Conversions.ToString(dr[5]);
                str_iftout = curr_pee;
                str_iftout = functocheck_waninterfaces(str_iftout);
                cry_locmap = Conversions.ToString(dr[8]);
                remote_peer = Conversions.ToString(dr[2]);
                map_tag = Conversions.ToString(dr[1]);
                // The local and remote ident lines come from the device's first access-list row,
                // or an empty string when there is none.
                acldet = fetch_acldetails1(devnum);
                toshw = "Interface : " + str_iftout + "\r\nCrypto map tag: " + map_tag + " , local addr " + cry_locmap + "\r\n" + acldet + "\r\ncurrent_peer " + remote_peer + "\r\nPERMIT, flags = {origin_is_acl,}\r\nlocal crypto endpt: " + cry_locmap + " , remote crypto endpt.: " + remote_peer + "\r\npath mtu 1500, ip mtu 1500, ip mtu idb " + str_iftout + "\r\ncurrent outbound spi: 0x0A496941(1725832)\r\n\r\n<output omitted for brevity>";
            }
            dr.Close();
            // With no crypto map row, buffer1 holds only a line break.
            buffer1 = toshw + "\r\n";
        }
        /// <summary>
        /// Builds the local and remote ident lines from the first Ext_Aclist row of the device. If
        /// there is none, it uses the first Namd_Aclist_Det row, where the same fields sit one
        /// column earlier (3, 4, 7 and 8 instead of 4, 5, 8 and 9). It returns an empty string when
        /// neither table has a row.
        /// </summary>
        private static string fetch_acldetails1(int devnum) {
            OleDbCommand cmdesp_enc;
            string remote_addr, remote_msk;
            OleDbDataReader dr_enc;
            string funcret, local_addr, local_msk;
            string toshw = "";
            cmdesp_enc = new OleDbCommand("select * from Ext_Aclist where ref_device=" + Conversions.ToString(devnum), con);
            dr_enc = cmdesp_enc.ExecuteReader();
            if (dr_enc.HasRows) {
                dr_enc.Read();
                local_addr = Conversions.ToString(dr_enc[4]);
                local_msk = Conversions.ToString(dr_enc[5]);
                remote_addr = Conversions.ToString(dr_enc[8]);
                remote_msk = Conversions.ToString(dr_enc[9]);
                toshw = "local ident (addr/mask/prot/port): (" + local_addr + "/" + local_msk + "/0/0)\r\nremote ident (addr/mask/prot/port): (" + remote_addr + "/" + remote_msk + "/0/0)\r\n";
            } else {
                // The first reader is closed before the variable is reused for the fallback query.
                // The Close after the if/else then closes whichever reader is current.
                dr_enc.Close();
                cmdesp_enc = new OleDbCommand("select * from Namd_Aclist_Det where ref_dev=" + Conversions.ToString(devnum), con);
                dr_enc = cmdesp_enc.ExecuteReader();
                if (dr_enc.HasRows) {
                    dr_enc.Read();
                    local_addr = Conversions.ToString(dr_enc[3]);
                    local_msk = Conversions.ToString(dr_enc[4]);
                    remote_addr = Conversions.ToString(dr_enc[7]);
                    remote_msk = Conversions.ToString(dr_enc[8]);
                    toshw = "local ident (addr/mask/prot/port): (" + local_addr + "/" + local_msk + "/0/0)\r\nremote ident (addr/mask/prot/port): (" + remote_addr + "/" + remote_msk + "/0/0)\r\n";
                }
            }
            dr_enc.Close();
            funcret = toshw;
            return funcret;
        }
        /// <summary>
        /// Lists one ISAKMP SA line per crypto map row of the current device. dst is the remote
        /// peer from column 2 and src is the local address from column 8, each padded to 22
        /// characters. The state, conn-id and slot are fixed text.
        /// </summary>
        private static void proctodisp_cryptoisakmp_info() {
            OleDbCommand cmdesp_enc = null;
            int devnum = functoret_devnumfrom_routdevtable(deviceused);
            OleDbDataReader dr_enc = null;
            string remotetraffpeer;
            string tolistshow = "dst                   src                   state     conn-id   slot";
            cmdesp_enc = new OleDbCommand("select * from tbl_vpncryptomap_info where dev_ref=" + Conversions.ToString(devnum), con);
            dr_enc = cmdesp_enc.ExecuteReader();
            while (dr_enc.Read()) {
                remotetraffpeer = Conversions.ToString(dr_enc[2]);
                string remote_pp = Conversions.ToString(dr_enc[8]);
                // Each entry starts and ends with a line break. With two rows the text is header,
                // break, row 1, break, break, row 2, break, so entries are separated by a blank
                // line.
                tolistshow = tolistshow + "\r\n" + remotetraffpeer + Strings.Space(checked(22 - Strings.Len(remotetraffpeer))) + remote_pp + Strings.Space(checked(22 - Strings.Len(remote_pp))) + "QM_IDLE   1          0\r\n";
            }
            dr_enc.Close();
            buffer1 = tolistshow + "\r\n";
        }
    }
}
