/*
 * Builds router-style output and device decisions from the simulator's OleDb tables, all centred
 * on the device named in modcon.deviceused. The CEF summary path first resets the shared lists
 * stripaddarr and deviceinfoarr. It then counts prefixes learned from MPLS-enabled neighbours and
 * from those neighbours' own next hops, and writes the resulting text to modcon.buffer1. The HSRP
 * check reads tbl_hsrpinfo for a device and for a peer in the same standby group, and returns the
 * name of the active one. The remaining helpers look up names, interfaces and addresses in the
 * switch and ethernet lists, start a ping, and record success when an IPv6 destination is found.
 * Every query runs on the shared connection modcon.con, which must already be open.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data.OleDb;

namespace CCENTDSIM
{
	internal sealed partial class modcon
	{
		private static string functo_convert_dotteddecimalto_binary(string strtmpipadd)
		{
			string[] stroctets = Strings.Split(strtmpipadd, ".", -1, CompareMethod.Binary);
			string strbinary = "";
			for (int i = 0; i < stroctets.Length; i = checked(i + 1))
			{
				string stroctet = stroctets[i];
				strbinary = strbinary + Convert.ToString(Conversions.ToInteger(stroctet), 2).PadLeft(8, '0') + " ";
			}
			strbinary = Strings.RTrim(strbinary);
			return strbinary;
		}

		/// <summary>
		/// Builds the CEF summary for deviceused and leaves it in buffer1. The count adds the
		/// prefixes found behind MPLS-enabled next hops (first query) to those found two hops away.
		/// The second query only records this device's own network addresses in stripaddarr,
		/// without counting them.
		/// </summary>
		private static void proctodisp_ipcefsummarydet()
		{
			int count1 = 0;
			// Both shared lists start with one empty slot. Code here and in the helpers fills the
			// last slot and then grows the array by one, so the final element is always an empty
			// placeholder.
			modcon.stripaddarr = new string[1];
			modcon.deviceinfoarr = new string[1];
			int tmpdevno = modcon.functoret_devnumfrom_routdevtable(deviceused);
			// Rows whose next_hop_devname is 'UA' have no neighbour and are skipped.
			OleDbDataReader oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select int_name,next_hop_devname,next_hopip from " + riptbl + " where ref=" + Conversions.ToString(tmpdevno) + " and next_hop_devname<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string strint = Conversions.ToString(oleDbDataReader[0]);
				// An interface adds to the count only when checkmplsenabled holds for it. It then
				// adds the number of addresses found on the neighbour at its far end.
				if (modcon.checkmplsenabled(Conversions.ToString(oleDbDataReader[0]), tmpdevno, deviceused))
				{
					string strnexthopdevname = Conversions.ToString(oleDbDataReader[1]);
					string strnexthopip = Conversions.ToString(oleDbDataReader[2]);
					count1 = checked(count1 + modcon.fetch_negipnetworkaddrdet1_forcefsummary(strnexthopdevname, strnexthopip, strint));
				}
			}
			oleDbDataReader.Close();
			oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select ip,mask from " + riptbl + " where ref=" + Conversions.ToString(tmpdevno) + " and ip<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string _dev_ip = Conversions.ToString(oleDbDataReader[0]);
				string strmask = Conversions.ToString(oleDbDataReader[1]);
				// The ip ANDed with its mask is stored, so the list holds network addresses rather
				// than host addresses.
				_dev_ip = modcon.subnetanding(_dev_ip, strmask);
				modcon.stripaddarr[Information.UBound(modcon.stripaddarr, 1)] = _dev_ip;
				modcon.stripaddarr = (string[])Utils.CopyArray(modcon.stripaddarr, new string[checked(Information.UBound(modcon.stripaddarr, 1) + 1 + 1)]);
			}
			oleDbDataReader.Close();
			int intsecondhopcount = modcon.fetchotheripsofthe_nexthopdev1_forcefsummary();
			count1 = checked(count1 + intsecondhopcount);
			string strsummary;
			// With no counted prefixes, the text depends only on whether CEF is enabled. Once
			// count1 is above zero, the detailed text is used without that check. For example,
			// count1 = 3 prints "3 prefixes (3/0 fwd/non-fwd)" and "(3 entries at this epoch)".
			if (count1 == 0 & modcon.check_ipcefenabled(modcon.deviceused))
			{
				strsummary = "IPv4(CEF is enabled And running)";
			}
			else if (count1 == 0 & !modcon.check_ipcefenabled(modcon.deviceused))
			{
				strsummary = "% CEF not running";
			}
			else
			{
				strsummary = string.Concat(new string[]
				{
					"IPv4(CEF is enabled And running)\r\nVRF Default:\r\n",
					Conversions.ToString(count1),
					" prefixes (",
					Conversions.ToString(count1),
					"/0 fwd/non-fwd)Table id 0, 1 resets\r\nDatabase epoch: 0 (",
					Conversions.ToString(count1),
					" entries at this epoch)"
				});
			}
			modcon.buffer1 = strsummary + "\r\n";
		}

		/// <summary>
		/// Counts addresses two hops away from deviceused. Every next-hop row is first packed as
		/// "interface#device#ip" and the reader is closed. Then, for each entry, each neighbour of
		/// that next hop other than deviceused is passed to
		/// fetchotheripsofthe_nexthopdev1_1_forcefsummary, and the returned counts are summed.
		/// </summary>
		private static int fetchotheripsofthe_nexthopdev1_forcefsummary()
		{
			int result = 0;
			int tmpdevno = modcon.functoret_devnumfrom_routdevtable(modcon.deviceused);
			OleDbDataReader oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select int_name,next_hop_devname,next_hopip from " + modcon.riptbl + " where ref=" + Conversions.ToString(tmpdevno) + " and next_hop_devname<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			// Collecting the rows first means the first reader is closed before each nested query
			// opens its own.
			string[] strnexthopdetarr = new string[1];
			while (oleDbDataReader.Read())
			{
				string strdet = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject(oleDbDataReader[0], "#"), oleDbDataReader[1]), "#"), oleDbDataReader[2]));
				strnexthopdetarr[Information.UBound(strnexthopdetarr, 1)] = strdet;
				strnexthopdetarr = (string[])Utils.CopyArray(strnexthopdetarr, new string[checked(Information.UBound(strnexthopdetarr, 1) + 1 + 1)]);
			}
			oleDbDataReader.Close();
			int intfirst = 0;
			// The last slot is the empty placeholder, so the loop stops one short of UBound. With
			// no rows, intlast is -1 and the loop body never runs.
			int intlast = checked(Information.UBound(strnexthopdetarr, 1) - 1);
            string[] strvarr1;
            for (int i = intfirst; i <= intlast; i = checked(i + 1))
			{
				strvarr1 = Strings.Split(strnexthopdetarr[i], "#", -1, CompareMethod.Binary);
				string strnextintname = strvarr1[0];
				string strnexthopdev = strvarr1[1];
				string strnexthopip = strvarr1[2];
				int tmpdevno1 = modcon.functoret_devnumfrom_routdevtable(strnexthopdev);
				// The ? parameter filters out deviceused, so the link from the next hop back to
				// this device is not treated as a second hop.
				OleDbCommand oleDbCommand = new OleDbCommand
				{
					CommandText = ("select next_hop_devname from " + modcon.riptbl + " where ref=" + Conversions.ToString(tmpdevno1) + " and next_hop_devname<>'UA'  and next_hop_devname<>?"),
					Connection = modcon.con
				};
				oleDbCommand.Parameters.AddWithValue("?", modcon.deviceused ?? "");
				oleDbDataReader = oleDbCommand.ExecuteReader();
				while (oleDbDataReader.Read())
				{
					string strtmpnxthopdev = Conversions.ToString(oleDbDataReader[0]);
					result = checked(result + modcon.fetchotheripsofthe_nexthopdev1_1_forcefsummary(strnextintname, strnexthopip, strtmpnxthopdev));
				}
				oleDbDataReader.Close();
			}
			return result;
		}

		/// <summary>
		/// Counts the non-'UA' addresses of one device reached through strdevip1. Loopback
		/// addresses stay as host addresses; the others are reduced to their network address. An
		/// address already known to checknegipexistalready is skipped. Any other address is counted
		/// only when its address/next-hop pair is not yet in deviceinfoarr, but the pair is
		/// appended either way.
		/// </summary>
		private static int fetchotheripsofthe_nexthopdev1_1_forcefsummary(string strint1, string strdevip1, string strtmpnxthopdev)
		{
			int count1 = 0;
			int tmpdevno = modcon.functoret_devnumfrom_routdevtable(strtmpnxthopdev);
			OleDbDataReader oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select int_name,ip,mask from " + modcon.riptbl + " where ref=" + Conversions.ToString(tmpdevno) + " and ip<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string strint = Conversions.ToString(oleDbDataReader[0]);
				string strip = Conversions.ToString(oleDbDataReader[1]);
				string strmask = Conversions.ToString(oleDbDataReader[2]);
				int intlabel;
				int intlabel1;
				// Matches "LOOPBACK" anywhere in the upper-cased name, so "Loopback0" and
				// "loopback1" both qualify.
				if (Strings.InStr(Strings.UCase(strint), "LOOPBACK", CompareMethod.Binary) > 0)
				{
					strip = strip;
				}
				else
				{
					strip = modcon.subnetanding(strip, strmask);
				}
				if (!modcon.checknegipexistalready(strip))
				{
					intlabel = modcon.generatempls_label();
					intlabel1 = modcon.generatempls_label();
					if (!modcon.checkipaddfinalrepeat(modcon.deviceinfoarr, strip, strdevip1))
                    {
						count1 = checked(count1 + 1);
					}
					modcon.deviceinfoarr[Information.UBound(modcon.deviceinfoarr, 1)] = strip + "#" + strdevip1;
					modcon.deviceinfoarr = (string[])Utils.CopyArray(modcon.deviceinfoarr, new string[checked(Information.UBound(modcon.deviceinfoarr, 1) + 1 + 1)]);
				}
			}
			oleDbDataReader.Close();
			return count1;
		}

		/// <summary>
		/// Counts addresses on neighbour strnegdevname, leaving out rows whose ip equals strnegip,
		/// the next-hop address passed in. Columns are read by position (2 interface, 3 ip, 4 mask,
		/// 5 speed), so this depends on the column order of riptbl. Each MPLS-enabled row whose ip
		/// is not 'UA' adds one address to stripaddarr and adds one to the count. That address is
		/// the loopback host address or, for other interfaces, the network address.
		/// </summary>
		private static int fetch_negipnetworkaddrdet1_forcefsummary(string strnegdevname, string strnegip, string strdevintname)
		{
			int intcount1 = 0;
			int tmpdevno = modcon.functoret_devnumfrom_routdevtable(strnegdevname);
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from " + modcon.riptbl + " where ref=" + Conversions.ToString(tmpdevno) + " and ip<>?"),
				Connection = modcon.con
			};
			oleDbCommand.Parameters.AddWithValue("?", strnegip ?? "");
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			while (oleDbDataReader.Read())
            {
				if (modcon.checkmplsenabled(Conversions.ToString(oleDbDataReader[2]), tmpdevno, strnegdevname))
				{
					string strtmpintname = Conversions.ToString(oleDbDataReader[2]);
					string strtmpip = Conversions.ToString(oleDbDataReader[3]);
					string strmask = Conversions.ToString(oleDbDataReader[4]);
					string strspeed = Conversions.ToString(oleDbDataReader[5]);
					if (Operators.CompareString(strtmpip, "UA", false) != 0)
					{
						int intlabel = modcon.generatempls_label();
						int intlabel1 = modcon.generatempls_label();
						if (Strings.InStr(Strings.UCase(strtmpintname), "LOOPBACK", CompareMethod.Binary) > 0)
						{
							strtmpip = strtmpip;
						}
						else
						{
							strtmpip = modcon.subnetanding(strtmpip, strmask);
						}
						modcon.stripaddarr[Information.UBound(modcon.stripaddarr, 1)] = strtmpip;
						modcon.stripaddarr = (string[])Utils.CopyArray(modcon.stripaddarr, new string[checked(Information.UBound(modcon.stripaddarr, 1) + 1 + 1)]);
						intcount1 = checked(intcount1 + 1);
					}
				}
			}
			oleDbDataReader.Close();
			return intcount1;
		}

		/// <summary>
		/// Returns the name of whichever of strdevname and its HSRP peer is active. It reads the
		/// device's first tbl_hsrpinfo row (columns 1 virtual ip, 2 priority, 3 group, 4 preempt, 6
		/// interface), then the first row of another device in the same group. Both devices must be
		/// linked to deviceused in sw_riplist, pass checkinterface, and share the same virtual IP.
		/// The higher priority wins; on equal priority, the higher reference address wins. Any
		/// failed condition gives an empty string. The result is null when the device's own
		/// interface check fails or when both addresses are equal.
		/// </summary>
		private static string proctocheck_hsrpconfigured(string strdevname)
		{
			string result = default(string);
			int tmpdevno = modcon.functoret_devnumfrom_routdevtable(strdevname);
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from tbl_hsrpinfo where ref_dev=" + Conversions.ToString(tmpdevno)),
				Connection = modcon.con
			};
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
				string strvirtualip = Conversions.ToString(oleDbDataReader[1]);
				if (modcon.checkdevice_swriplisttable(strdevname))
				{
					if (Operators.CompareString(strvirtualip, "", false) != 0 & Operators.CompareString(strvirtualip, "UA", false) != 0)
					{
						int tmpgrpno = Conversions.ToInteger(oleDbDataReader[3]);
						bool hsrppreempt = Conversions.ToBoolean(oleDbDataReader[4]);
						int tmppriority = Conversions.ToInteger(oleDbDataReader[2]);
						// A priority of 0 is treated as 100, so an unset priority ties with an
						// explicit 100.
						if (tmppriority == 0)
                        {
							tmppriority = 100;
						}
						string strhsrpint = Conversions.ToString(oleDbDataReader[6]);
						bool validint = modcon.checkinterface(strhsrpint, strdevname);
						if (!validint)
						{
							result = null;
						}
						else
						{
							string strrefip = modcon.function_toret_refdevipfromhsrptable(tmpdevno, strhsrpint);
							// Peer values start as the device's own and are replaced only if a
							// peer row is found.
							int peerpriority = tmppriority;
							string strpeerrefip = strrefip;
							string strpeerdevname = strdevname;
							oleDbDataReader.Close();
							oleDbCommand = new OleDbCommand
							{
								CommandText = ("select * from tbl_hsrpinfo where ref_dev<>" + Conversions.ToString(tmpdevno) + " and standby_grpno=" + Conversions.ToString(tmpgrpno)),
								Connection = modcon.con
							};
							oleDbDataReader = oleDbCommand.ExecuteReader();
							if (oleDbDataReader.HasRows)
							{
								oleDbDataReader.Read();
								// Column 0 is taken as the peer's device number and is used to
								// look up its name and reference address.
								int peerdevno = Conversions.ToInteger(oleDbDataReader[0]);
								strpeerdevname = modcon.functoret_devnamefrom_routerdevtable(peerdevno);
								if (modcon.checkdevice_swriplisttable(strpeerdevname))
								{
									string strpeervirtualip = Conversions.ToString(oleDbDataReader[1]);
									tmpgrpno = Conversions.ToInteger(oleDbDataReader[3]);
									bool peerpreempt = Conversions.ToBoolean(oleDbDataReader[4]);
									peerpriority = Conversions.ToInteger(oleDbDataReader[2]);
									if (peerpriority == 0)
									{
										peerpriority = 100;
									}
									string strpeerint = Conversions.ToString(oleDbDataReader[6]);
									validint = modcon.checkinterface(strpeerint, strpeerdevname);
									if (!validint)
									{
										result = "";
									}
									else
									{
										strpeerrefip = modcon.function_toret_refdevipfromhsrptable(peerdevno, strpeerint);
										if (Operators.CompareString(strvirtualip, strpeervirtualip, false) == 0)
										{
											// Example: priorities 110 and 0 compare as 110 against
											// 100, so the device itself is returned.
											if (tmppriority != peerpriority)
											{
												if (tmppriority > peerpriority)
												{
													// The winner's name is read again from the device
													// table by number, rather than reusing the argument.
													strdevname = modcon.functoret_devnamefrom_routerdevtable(tmpdevno);
													result = strdevname;
												}
												else
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(peerdevno);
													result = strdevname;
												}
											}
											else if (Operators.CompareString(strrefip, "", false) != 0 & Operators.CompareString(strrefip, "UA", false) != 0 & Operators.CompareString(strpeerrefip, "", false) != 0 & Operators.CompareString(strpeerrefip, "UA", false) != 0)
											{
												// The IPs are compared octet by octet, as
												// numbers. If the addresses are equal, neither
												// branch runs and result stays null.
												if (string.CompareOrdinal(functo_convert_dotteddecimalto_binary(strrefip), functo_convert_dotteddecimalto_binary(strpeerrefip)) > 0)
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(tmpdevno);
													result = strdevname;
												}
												else if (string.CompareOrdinal(functo_convert_dotteddecimalto_binary(strrefip), functo_convert_dotteddecimalto_binary(strpeerrefip)) < 0)
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(peerdevno);
													result = strdevname;
												}
											}
											else
											{
												result = "";
											}
										}
										else
										{
											result = "";
										}
									}
								}
								else
								{
									result = "";
								}
							}
							else
							{
								result = "";
							}
						}
					}
					else
					{
						result = "";
					}
				}
				else
				{
					result = "";
				}
			}
			else
			{
				result = "";
			}
			oleDbDataReader.Close();
			return result;
		}

		/// <summary>
		/// Returns dev_name for the given dev_no. With several matches, the first row read is used;
		/// with none, the result is an empty string.
		/// </summary>
		private static string functoret_devnamefrom_routerdevtable(int intdevid)
		{
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("SELECT [" + modcon.rdevtble + "].[dev_name]" + "  FROM " + modcon.rdevtble + " where [" + modcon.rdevtble + "].[dev_no] = " + Conversions.ToString(intdevid)),
				Connection = modcon.con
			};
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			string strdevname = "";
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
                strdevname = Conversions.ToString(oleDbDataReader[0]);
			}
			oleDbDataReader.Close();
			return strdevname;
		}

		/// <summary>
		/// Reads column 2 of the first sw_riplist row that links deviceused (sub_dev) to strdevname
		/// (mast_dev), and checks strintname against it. OleDb binds ? parameters by position, so
		/// the two AddWithValue calls must stay in the order of the markers.
		/// </summary>
		private static bool checkinterface(string strintname, string strdevname)
		{
			bool result;
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from sw_riplist where sub_dev=? and mast_dev=?"),
				Connection = modcon.con
			};
			oleDbCommand.Parameters.AddWithValue("?", modcon.deviceused ?? "");
			oleDbCommand.Parameters.AddWithValue("?", strdevname ?? "");
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			string strmastint = "";
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
                strmastint = Conversions.ToString(oleDbDataReader[2]);
			}
			// No sw_riplist row leaves strmastint empty, so the check is true only when strintname is
			// empty too. Case is ignored in the match.
			if (Operators.CompareString(Strings.UCase(strintname), Strings.UCase(strmastint), false) == 0)
			{
				result = true;
			}
			else
			{
				result = false;
			}
			oleDbDataReader.Close();
			return result;
		}

		/// <summary>
		/// True when at least one sw_riplist row has deviceused as sub_dev and strdevname as
		/// mast_dev.
		/// </summary>
		private static bool checkdevice_swriplisttable(string strdevname)
		{
			bool result;
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from sw_riplist where sub_dev=? and mast_dev=?"),
				Connection = modcon.con
			};
			oleDbCommand.Parameters.AddWithValue("?", modcon.deviceused ?? "");
			oleDbCommand.Parameters.AddWithValue("?", strdevname ?? "");
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			if (oleDbDataReader.HasRows)
			{
				result = true;
			}
			else
			{
				result = false;
			}
			oleDbDataReader.Close();
			return result;
		}

		/// <summary>
		/// Looks up each address from index 1 upward (slot 0 is not checked) in riptbl and reads
		/// column 10 of the first matching row. isup holds the value from the last address that
		/// matched. The method returns boxed true only when that value is true; otherwise it
		/// returns null rather than false.
		/// </summary>
		private static object check_interface_up(string[] mast_ip)
		{
			bool isup = false;
			object result = default(object);
			int intfirst = 1;
			int intlast = Information.UBound(mast_ip, 1);
			for (int i = intfirst; i <= intlast; i = checked(i + 1))
			{
				OleDbCommand oleDbCommand = new OleDbCommand
				{
					CommandText = ("select * from " + modcon.riptbl + " where ip=?"),
					Connection = modcon.con
				};
				oleDbCommand.Parameters.AddWithValue("?", mast_ip[i] ?? "");
				OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
				if (oleDbDataReader.HasRows)
				{
					oleDbDataReader.Read();
					isup = Conversions.ToBoolean(oleDbDataReader[10]);
				}
				oleDbDataReader.Close();
            }
			if (isup)
			{
				result = true;
			}
			return result;
		}

		/// <summary>
		/// Scans mast_ip from index 1 and returns the first address whose first sw_riplist row has
		/// mast_dev (column 3) equal to strdevname, compared case-sensitively. Returns an empty
		/// string when no address qualifies.
		/// </summary>
		private static string fetch_ipaddress_fromethiplisttable(string strdevname, string[] mast_ip)
		{
			string strmastip = "";
			int intfirst = 1;
			int intlast = Information.UBound(mast_ip, 1);
			for (int i = intfirst; i <= intlast; i = checked(i + 1))
			{
				OleDbCommand oleDbCommand = new OleDbCommand
				{
					CommandText = ("select * from sw_riplist where mast_ip=?"),
					Connection = modcon.con
				};
				oleDbCommand.Parameters.AddWithValue("?", mast_ip[i] ?? "");
				OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
				if (oleDbDataReader.HasRows)
				{
					oleDbDataReader.Read();
					string strmastdev = Conversions.ToString(oleDbDataReader[3]);
					if (Operators.CompareString(strdevname, strmastdev, false) == 0)
					{
						strmastip = mast_ip[i];
						oleDbDataReader.Close();
						break;
					}
				}
				oleDbDataReader.Close();
			}
			return strmastip;
		}

		/// <summary>
		/// Maps a master address to the sub_ip of its first eth_iplist row, or to an empty string
		/// when there is no such row.
		/// </summary>
		private static string fetchipaddress_from_etheriplist_table(string mastip)
		{
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select sub_ip from eth_iplist where master_ip=?"),
				Connection = modcon.con
			};
			oleDbCommand.Parameters.AddWithValue("?", mastip ?? "");
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			string strsubip = "";
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
				strsubip = Conversions.ToString(oleDbDataReader[0]);
			}
			oleDbDataReader.Close();
			return strsubip;
		}

		/// <summary>
		/// Sets start_dev and src_dev to the current device before route_ping runs. The outcome is
		/// stored in the shared ping_success flag and also returned.
		/// </summary>
		public static bool checkforconnectivity(string q_str)
		{
			modcon.start_dev = modcon.deviceused;
			modcon.src_dev = modcon.deviceused;
			modcon.ping_success = modcon.route_ping(q_str);
			bool result;
			if (modcon.ping_success)
			{
				result = true;
			}
			else
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Checks an IPv6 destination against def_dev1. It succeeds when ip_add1 already equals
		/// des_ip, or when any IPV_Info row of def_dev1 has column 1 equal to des_ip, compared
		/// case-sensitively. On success, ping_success is set and calculatepath is called.
		/// Otherwise, no shared state changes.
		/// </summary>
		private static void default_gateway_condfor_ipv6(string[] ipaddress1, string[] current_dev_int1, string ip_add1, int uip_index, int uip_index1, string[] used_ip, string[] path, string def_dev1, string current_dev, int k)
		{
			int tmp = modcon.functoret_devnumfrom_routdevtable(def_dev1);
			// A direct match returns before any query is run.
			if (Operators.CompareString(ip_add1, modcon.des_ip, false) == 0)
			{
				modcon.ping_success = true;
				modcon.calculatepath();
				return;
			}
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from IPV_Info where ref=" + Conversions.ToString(tmp)),
				Connection = modcon.con
			};
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string tmp_addr1 = Conversions.ToString(oleDbDataReader[1]);
				// On a match the reader is closed and the method returns.
				if (Operators.CompareString(tmp_addr1, modcon.des_ip, false) == 0)
				{
					modcon.ping_success = true;
					modcon.calculatepath();
					oleDbDataReader.Close();
					return;
				}
			}
			oleDbDataReader.Close();
		}
	}
}
