using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data.OleDb;

namespace CCENTDSIM
{
	internal sealed partial class modcon
	{
		private static string functo_convert_hexadecimalto_binary(string strtmpipadd)
		{
			string result;
			string[] array = Strings.Split(strtmpipadd, ".", -1, CompareMethod.Binary);
			string str = "";
			string[] array2 = array;
			for (int i = 0; i < array2.Length; i = checked(i + 1))
			{
				string text = array2[i];
				str = str + Convert.ToString(Conversions.ToInteger(text), 2).PadLeft(8, '0') + " ";
			}
			str = Strings.RTrim(str);
			result = str;
			return result;
		}

		private static void proctodisp_ipcefsummarydet()
		{
			int num = 0;
			// stripaddarr and deviceinfoarr are shared state, reset to a single empty slot here
			// before any of the helpers below append to them.
			modcon.stripaddarr = new string[1];
			// deviceinfoarr is only filled by fetchotheripsofthe_nexthopdev1_1_forcefsummary, so
			// it has to be cleared before every summary run.
			modcon.deviceinfoarr = new string[1];
			int num2 = modcon.functoret_devnumfrom_routdevtable(deviceused);
			OleDbDataReader oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select int_name,next_hop_devname,next_hopip from " + riptbl + " where ref=" + Conversions.ToString(num2) + " and next_hop_devname<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string strint = Conversions.ToString(oleDbDataReader[0]);
				if (modcon.checkmplsenabled(Conversions.ToString(oleDbDataReader[0]), num2, deviceused))
				{
					string strnexthopdevname = Conversions.ToString(oleDbDataReader[1]);
					string strnexthopip = Conversions.ToString(oleDbDataReader[2]);
					// Counts the prefixes learned from each directly connected neighbour whose
					// interface passes checkmplsenabled.
					num = checked(num + modcon.fetch_negipnetworkaddrdet1_forcefsummary(strnexthopdevname, strnexthopip, strint));
				}
			}
			oleDbDataReader.Close();
			oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select ip,mask from " + riptbl + " where ref=" + Conversions.ToString(num2) + " and ip<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string _dev_ip = Conversions.ToString(oleDbDataReader[0]);
				string strmask = Conversions.ToString(oleDbDataReader[1]);
				_dev_ip = modcon.subnetanding(_dev_ip, strmask);
				modcon.stripaddarr[Information.UBound(modcon.stripaddarr, 1)] = _dev_ip;
				// Append pattern: the current last slot is filled, then the array grows by one,
				// which leaves a trailing empty element that readers of stripaddarr have to skip.
				modcon.stripaddarr = (string[])Utils.CopyArray(modcon.stripaddarr, new string[checked(Information.UBound(modcon.stripaddarr, 1) + 1 + 1)]);
			}
			oleDbDataReader.Close();
			// Runs after stripaddarr holds both the neighbours' networks and this device's own
			// networks, because checknegipexistalready filters second-hop prefixes against them.
			int num3 = modcon.fetchotheripsofthe_nexthopdev1_forcefsummary();
			num = checked(num + num3);
			string text;
			// A count of zero prints only the CEF state; any prefixes print the full summary, with
			// the same count used for prefixes, forwarding entries and epoch entries.
			if (num == 0 & modcon.check_ipcefenabled(modcon.deviceused))
			{
				text = "IPv4(CEF is enabled And running)";
			}
			else if (num == 0 & !modcon.check_ipcefenabled(modcon.deviceused))
			{
				text = "% CEF not running";
			}
			else
			{
				text = string.Concat(new string[]
				{
					"IPv4(CEF is enabled And running)\r\nVRF Default:\r\n",
					Conversions.ToString(num),
					" prefixes (",
					Conversions.ToString(num),
					"/0 fwd/non-fwd)Table id 0, 1 resets\r\nDatabase epoch: 0 (",
					Conversions.ToString(num),
					" entries at this epoch)"
				});
			}
			modcon.buffer1 = text + "\r\n";
		}

		private static int fetchotheripsofthe_nexthopdev1_forcefsummary()
		{
			int result = 0;
			int num = modcon.functoret_devnumfrom_routdevtable(modcon.deviceused);
			OleDbDataReader oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select int_name,next_hop_devname,next_hopip from " + modcon.riptbl + " where ref=" + Conversions.ToString(num) + " and next_hop_devname<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			string[] array = new string[1];
			while (oleDbDataReader.Read())
			{
				// Each next-hop row is packed as "int_name#next_hop_devname#next_hopip" and split
				// on "#" again below, so none of these three values may contain "#".
				string value = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject(oleDbDataReader[0], "#"), oleDbDataReader[1]), "#"), oleDbDataReader[2]));
				array[Information.UBound(array, 1)] = value;
				array = (string[])Utils.CopyArray(array, new string[checked(Information.UBound(array, 1) + 1 + 1)]);
			}
			oleDbDataReader.Close();
			int num2 = 0;
			// The growing array always ends with one unused empty slot, so the loop stops at
			// UBound - 1; when the reader returned no rows, UBound is 0, the upper bound is -1 and
			// the loop body never runs.
			int num3 = checked(Information.UBound(array, 1) - 1);
            string[] array2;
            for (int i = num2; i <= num3; i = checked(i + 1))
			{
				array2 = Strings.Split(array[i], "#", -1, CompareMethod.Binary);
				string strnextintname = array2[0];
				string strnexthopdev = array2[1];
				string strnexthopip = array2[2];
				int num4 = modcon.functoret_devnumfrom_routdevtable(strnexthopdev);
				OleDbCommand oleDbCommand = new OleDbCommand
				{
					CommandText = ("select next_hop_devname from " + modcon.riptbl + " where ref=" + Conversions.ToString(num4) + " and next_hop_devname<>'UA'  and next_hop_devname<>?"),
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

		private static int fetchotheripsofthe_nexthopdev1_1_forcefsummary(string strint1, string strdevip1, string strtmpnxthopdev)
		{
			int num = 0;
			int num2 = modcon.functoret_devnumfrom_routdevtable(strtmpnxthopdev);
			OleDbDataReader oleDbDataReader = new OleDbCommand
			{
				CommandText = ("select int_name,ip,mask from " + modcon.riptbl + " where ref=" + Conversions.ToString(num2) + " and ip<>'UA'"),
				Connection = modcon.con
			}.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string text = Conversions.ToString(oleDbDataReader[0]);
				string strip = Conversions.ToString(oleDbDataReader[1]);
				string strmask = Conversions.ToString(oleDbDataReader[2]);
				int num3;
				int num4;
				// Loopback addresses are kept exactly as stored, while all other interfaces are
				// reduced to their network address with the mask.
				if (Strings.InStr(Strings.UCase(text), "LOOPBACK", CompareMethod.Binary) > 0)
				{
					strip = strip;
				}
				else
				{
					strip = modcon.subnetanding(strip, strmask);
				}
				// A prefix is only counted when the device does not already reach it through a
				// direct neighbour.
				if (!modcon.checknegipexistalready(strip))
				{
					// The two generated labels are never read in this method; the calls are kept
					// only because they advance the label generator.
					num3 = modcon.generatempls_label();
					num4 = modcon.generatempls_label();
					// The count goes up once per distinct prefix and next-hop pair, yet the pair
					// is appended to deviceinfoarr whether or not it was already present.
					if (!modcon.checkipaddfinalrepeat(modcon.deviceinfoarr, strip, strdevip1))
                    {
						num = checked(num + 1);
					}
					modcon.deviceinfoarr[Information.UBound(modcon.deviceinfoarr, 1)] = strip + "#" + strdevip1;
					modcon.deviceinfoarr = (string[])Utils.CopyArray(modcon.deviceinfoarr, new string[checked(Information.UBound(modcon.deviceinfoarr, 1) + 1 + 1)]);
				}
			}
			oleDbDataReader.Close();
			return num;
		}

		private static int fetch_negipnetworkaddrdet1_forcefsummary(string strnegdevname, string strnegip, string strdevintname)
		{
			int num = 0;
			int num2 = modcon.functoret_devnumfrom_routdevtable(strnegdevname);
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from " + modcon.riptbl + " where ref=" + Conversions.ToString(num2) + " and ip<>?"),
				Connection = modcon.con
			};
			oleDbCommand.Parameters.AddWithValue("?", strnegip ?? "");
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			int result = 0;
			while (oleDbDataReader.Read())
            {
				if (modcon.checkmplsenabled(Conversions.ToString(oleDbDataReader[2]), num2, strnegdevname))
				{
					string text = Conversions.ToString(oleDbDataReader[2]);
					string text2 = Conversions.ToString(oleDbDataReader[3]);
					string strmask = Conversions.ToString(oleDbDataReader[4]);
					string strspeed = Conversions.ToString(oleDbDataReader[5]);
					// Unassigned interfaces are stored as "UA" and are neither counted nor added
					// to stripaddarr.
					if (Operators.CompareString(text2, "UA", false) != 0)
					{
						int num3 = modcon.generatempls_label();
						int num4 = modcon.generatempls_label();
						if (Strings.InStr(Strings.UCase(text), "LOOPBACK", CompareMethod.Binary) > 0)
						{
							text2 = text2;
						}
						else
						{
							text2 = modcon.subnetanding(text2, strmask);
						}
						modcon.stripaddarr[Information.UBound(modcon.stripaddarr, 1)] = text2;
						modcon.stripaddarr = (string[])Utils.CopyArray(modcon.stripaddarr, new string[checked(Information.UBound(modcon.stripaddarr, 1) + 1 + 1)]);
						num = checked(num + 1);
					}
				}
			}
			oleDbDataReader.Close();
			result = num;
			return result;
		}

		/// <summary>
		/// Returns the name of the device that wins an HSRP group against a peer holding the same
		/// virtual address. A higher priority wins; on equal priorities the reference IP that
		/// compares greater as a string wins. An empty string means no decision, and null means the
		/// local interface check failed.
		/// </summary>
		private static string proctocheck_hsrpconfigured(string strdevname)
		{
			string result = default(string);
			int num = modcon.functoret_devnumfrom_routdevtable(strdevname);
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from tbl_hsrpinfo where ref_dev=" + Conversions.ToString(num)),
				Connection = modcon.con
			};
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
				string b = Conversions.ToString(oleDbDataReader[1]);
				if (modcon.checkdevice_swriplisttable(strdevname))
				{
					if (Operators.CompareString(b, "", false) != 0 & Operators.CompareString(b, "UA", false) != 0)
					{
						int num2 = Conversions.ToInteger(oleDbDataReader[3]);
						bool flag = Conversions.ToBoolean(oleDbDataReader[4]);
						int num3 = Conversions.ToInteger(oleDbDataReader[2]);
						// A stored priority of 0 is treated as 100 on both sides of the
						// comparison.
						if (num3 == 0)
                        {
							num3 = 100;
						}
						string text = Conversions.ToString(oleDbDataReader[6]);
						bool flag2 = modcon.checkinterface(text, strdevname);
						if (!flag2)
						{
							result = null;
						}
						else
						{
							string text2 = modcon.function_toret_refdevipfromhsrptable(num, text);
							int num4 = num3;
							string text3 = text2;
							string text4 = strdevname;
							oleDbDataReader.Close();
							oleDbCommand = new OleDbCommand
							{
								CommandText = ("select * from tbl_hsrpinfo where ref_dev<>" + Conversions.ToString(num) + " and standby_grpno=" + Conversions.ToString(num2)),
								Connection = modcon.con
							};
							oleDbDataReader = oleDbCommand.ExecuteReader();
							if (oleDbDataReader.HasRows)
							{
								oleDbDataReader.Read();
								int num5 = Conversions.ToInteger(oleDbDataReader[0]);
								text4 = modcon.functoret_devnamefrom_routerdevtable(num5);
								if (modcon.checkdevice_swriplisttable(text4))
								{
									string text5 = Conversions.ToString(oleDbDataReader[1]);
									num2 = Conversions.ToInteger(oleDbDataReader[3]);
									bool flag3 = Conversions.ToBoolean(oleDbDataReader[4]);
									num4 = Conversions.ToInteger(oleDbDataReader[2]);
									if (num4 == 0)
									{
										num4 = 100;
									}
									string text6 = Conversions.ToString(oleDbDataReader[6]);
									flag2 = modcon.checkinterface(text6, text4);
									if (!flag2)
									{
										result = "";
									}
									else
									{
										text3 = modcon.function_toret_refdevipfromhsrptable(num5, text6);
										// Both devices have to hold the same virtual address
										// before their priorities are compared.
										if (Operators.CompareString(b, text5, false) == 0)
										{
											if (num3 != num4)
											{
												if (num3 > num4)
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(num);
													result = strdevname;
												}
												else
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(num5);
													result = strdevname;
												}
											}
											else if (Operators.CompareString(text2, "", false) != 0 & Operators.CompareString(text2, "UA", false) != 0 & Operators.CompareString(text3, "", false) != 0 & Operators.CompareString(text3, "UA", false) != 0)
											{
												// The IPs are compared as strings rather than
												// numerically. If the strings are equal, neither
												// branch runs and result stays null.
												if (text2.CompareTo(text3) == 1)
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(num);
													result = strdevname;
												}
												else if (text2.CompareTo(text3) == -1)
												{
													strdevname = modcon.functoret_devnamefrom_routerdevtable(num5);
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

		private static string functoret_devnamefrom_routerdevtable(int intdevid)
		{
			string result = default(string);
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("SELECT [" + modcon.rdevtble + "].[dev_name]" + "  FROM " + modcon.rdevtble + " where [" + modcon.rdevtble + "].[dev_no] = " + Conversions.ToString(intdevid)),
				Connection = modcon.con
			};
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			string text = "";
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
                text = Conversions.ToString(oleDbDataReader[0]);
			}
			oleDbDataReader.Close();
			result = text;
			return result;
		}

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
			string text = "";
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
                text = Conversions.ToString(oleDbDataReader[2]);
			}
			// No sw_riplist row leaves text empty, so the check is true only when strintname is
			// empty too. Case is ignored in the match.
			if (Operators.CompareString(Strings.UCase(strintname), Strings.UCase(text), false) == 0)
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
		/// Returns the up flag (column 10) of the last address in mast_ip that matches a row; when
		/// no address matches, or the last match is down, the result is null rather than false.
		/// Index 0 of mast_ip is skipped.
		/// </summary>
		private static object check_interface_up(string[] mast_ip)
		{
			bool flag = false;
			object result = default(object);
			int num = 1;
			int num2 = Information.UBound(mast_ip, 1);
			for (int i = num; i <= num2; i = checked(i + 1))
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
					flag = Conversions.ToBoolean(oleDbDataReader[10]);
				}
				oleDbDataReader.Close();
            }
			if (flag)
			{
				result = true;
			}
			return result;
		}

		private static string fetch_ipaddress_fromethiplisttable(string strdevname, string[] mast_ip)
		{
			string result = default(string);
			string text = "";
			int num = 1;
			int num2 = Information.UBound(mast_ip, 1);
			// Starts at index 1, so the first element of mast_ip is never looked up.
			for (int i = num; i <= num2; i = checked(i + 1))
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
					string text2 = Conversions.ToString(oleDbDataReader[3]);
					// Returns the first address whose sw_riplist row has column 3 equal to
					// strdevname, compared case-sensitively; if none matches, an empty string is
					// returned.
					if (Operators.CompareString(strdevname, text2, false) == 0)
					{
						text = mast_ip[i];
						oleDbDataReader.Close();
						break;
					}
				}
				oleDbDataReader.Close();
			}
			result = text;
			return result;
		}

		private static string fetchipaddress_from_etheriplist_table(string mastip)
		{
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select sub_ip from eth_iplist where master_ip=?"),
				Connection = modcon.con
			};
			oleDbCommand.Parameters.AddWithValue("?", mastip ?? "");
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			string result = default(string);
			string text = "";
			// Only the first matching row is used; an empty string is returned when there is none.
			if (oleDbDataReader.HasRows)
			{
				oleDbDataReader.Read();
				text = Conversions.ToString(oleDbDataReader[0]);
			}
			oleDbDataReader.Close();
			result = text;
			return result;
		}

		public static bool checkforconnectivity(string q_str)
		{
			// route_ping starts its walk from the current device, so both start_dev and src_dev
			// have to be set before it is called.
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

		private static void default_gateway_condfor_ipv6(string[] ipaddress1, string[] current_dev_int1, string ip_add1, int uip_index, int uip_index1, string[] used_ip, string[] path, string def_dev1, string current_dev, int k)
		{
			int num = modcon.functoret_devnumfrom_routdevtable(def_dev1);
			// The search succeeds at once when the gateway address is itself the destination;
			// otherwise every IPV_Info address of def_dev1 is checked against des_ip.
			if (Operators.CompareString(ip_add1, modcon.des_ip, false) == 0)
			{
				modcon.ping_success = true;
				modcon.calculatepath();
				return;
			}
			OleDbCommand oleDbCommand = new OleDbCommand
			{
				CommandText = ("select * from IPV_Info where ref=" + Conversions.ToString(num)),
				Connection = modcon.con
			};
			OleDbDataReader oleDbDataReader = oleDbCommand.ExecuteReader();
			while (oleDbDataReader.Read())
			{
				string text = Conversions.ToString(oleDbDataReader[1]);
				// On a match the reader is closed and the method returns.
				if (Operators.CompareString(text, modcon.des_ip, false) == 0)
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
