-- commandsbackup: the tables the program reads and writes, and the reference rows its jobs need
-- that are not command syntax (those are in commandsyntax.sql). The build turns this file into
-- the SQLite file commandsbackup.mdb; the OleDb stand-in (stubs/OleDb) opens it.
-- Columns stand where the code reads them by position (SELECT * and joins). Types: TEXT COLLATE
-- NOCASE for Jet Text and Memo, LONG for Long Integer, YESNO for Yes/No (0/1). Defaults are the
-- markers the code tests for: 'UA' unassigned, 'NA' not applicable, 'd' no routing protocol,
-- 'Not Set', 'nill'; numbers default to 0 and Yes/No to No.

-- Per-device settings. routervariables and configdata are dropped and created again at every
-- load (one row per config_template variable, one column per device), so they must exist.
CREATE TABLE config_template (
  Config_Variable TEXT COLLATE NOCASE,
  default_value TEXT COLLATE NOCASE DEFAULT ''
);
CREATE TABLE routervariables (
  Config_Variable TEXT COLLATE NOCASE
);
CREATE TABLE configdata (
  Config_Variable TEXT COLLATE NOCASE,
  default1 TEXT COLLATE NOCASE
);

-- The designer's palette: models, their slots and the interfaces in each slot.
CREATE TABLE device_models (
  device_index LONG DEFAULT 0,
  device_name TEXT COLLATE NOCASE,
  device_model TEXT COLLATE NOCASE,
  configure YESNO DEFAULT 0,
  description TEXT COLLATE NOCASE DEFAULT '',
  image_path TEXT COLLATE NOCASE DEFAULT ''
);
CREATE TABLE devicetemplate (
  device_index LONG DEFAULT 0,
  device TEXT COLLATE NOCASE
);
CREATE TABLE slot_info (
  slot_index LONG DEFAULT 0,
  slot_number TEXT COLLATE NOCASE,
  ref LONG DEFAULT 0
);
CREATE TABLE interface_info (
  interface_type TEXT COLLATE NOCASE,
  interface_num LONG DEFAULT 0,
  ref LONG DEFAULT 0
);

-- Port names of extended access lists, and the commands each transport protocol carries.
CREATE TABLE Protocols (
  Prot_name TEXT COLLATE NOCASE,
  Prot_num LONG DEFAULT 0
);
CREATE TABLE Protocol_match (
  match_id LONG DEFAULT 0,
  trans_prot TEXT COLLATE NOCASE,
  app_command TEXT COLLATE NOCASE
);

-- Labs: exercises, expected answers per device, success per device.
CREATE TABLE Lab_GUIExercises (
  labind LONG DEFAULT 0,
  lab_name TEXT COLLATE NOCASE,
  lab_description TEXT COLLATE NOCASE,
  lab_file TEXT COLLATE NOCASE,
  labcomplete YESNO DEFAULT 0,
  labsuccess YESNO DEFAULT 0,
  lab_reset YESNO DEFAULT 0
);
CREATE TABLE LabGUI_CorAnswers (
  labind LONG DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  question TEXT COLLATE NOCASE,
  corans TEXT COLLATE NOCASE,
  userans YESNO DEFAULT 0,
  answer_type TEXT COLLATE NOCASE
);
CREATE TABLE Lab_GUIAnswers (
  labind LONG DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  labsuccess YESNO DEFAULT 0
);

-- Devices and interfaces of the loaded network.
CREATE TABLE device (
  dev_index LONG DEFAULT 0,
  Dev_cat TEXT COLLATE NOCASE,
  Device_Name TEXT COLLATE NOCASE
);
CREATE TABLE int_device (
  int_index LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE
);
-- Columns 0-13 are read by position; the command tables name further columns to update.
CREATE TABLE int_det (
  int_index LONG DEFAULT 0,
  int_name TEXT COLLATE NOCASE,
  ip_address TEXT COLLATE NOCASE DEFAULT 'UA',
  mask_address TEXT COLLATE NOCASE DEFAULT 'UA',
  shutdown TEXT COLLATE NOCASE DEFAULT 'down',
  line TEXT COLLATE NOCASE DEFAULT 'down',
  prot TEXT COLLATE NOCASE DEFAULT 'down',
  description TEXT COLLATE NOCASE DEFAULT 'Not Set',
  bandwidth TEXT COLLATE NOCASE DEFAULT 'Not Set',
  encap_short TEXT COLLATE NOCASE DEFAULT 'Not Set',
  clock_rate TEXT COLLATE NOCASE DEFAULT 'Not Set',
  cdp_status TEXT COLLATE NOCASE DEFAULT 'enabled',
  keepalive TEXT COLLATE NOCASE DEFAULT 'Not Set',
  lmi_type TEXT COLLATE NOCASE DEFAULT 'Not Set',
  ref LONG DEFAULT 0,
  frame_type TEXT COLLATE NOCASE DEFAULT 'Not Set',
  d_group_num TEXT COLLATE NOCASE DEFAULT 'Not Set',
  d_string TEXT COLLATE NOCASE DEFAULT 'Not Set',
  dailer_dest_ip TEXT COLLATE NOCASE DEFAULT 'Not Set'
);
CREATE TABLE ARP (
  int_name TEXT COLLATE NOCASE,
  ip_addr TEXT COLLATE NOCASE,
  mac_addr TEXT COLLATE NOCASE,
  ref LONG DEFAULT 0
);
CREATE TABLE devicenames (
  ref LONG DEFAULT 0,
  hostname TEXT COLLATE NOCASE,
  xpos LONG DEFAULT 0,
  ypos LONG DEFAULT 0
);
CREATE TABLE dev_conntype (
  dev_name TEXT COLLATE NOCASE,
  int_type TEXT COLLATE NOCASE,
  conn_type TEXT COLLATE NOCASE
);

-- Routing: one device table and one interface table per protocol (the names are held in
-- modcon's rdevtble/riptbl, osdevtble/osiptbl, eidevtble/eiiptbl, bgpdevtbl/bgpiptbl).
-- nw_protocol: 'r' RIP, 'o' OSPF, 'e' EIGRP, 'b' BGP, 'd' none.
CREATE TABLE rout_dev (
  dev_no LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE route_ip (
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'd',
  nwnum TEXT COLLATE NOCASE DEFAULT '',
  int_name TEXT COLLATE NOCASE,
  ip TEXT COLLATE NOCASE DEFAULT 'UA',
  mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  metric LONG DEFAULT 0,
  int_status YESNO DEFAULT 0,
  ref LONG DEFAULT 0,
  l2_isdn YESNO DEFAULT 0,
  l2_frame YESNO DEFAULT 0,
  rip_index LONG DEFAULT 0,
  nat_outside_int YESNO DEFAULT 0,
  in_acl_num LONG DEFAULT -1,
  out_acl_num LONG DEFAULT -1,
  nat_inside_int YESNO DEFAULT 0,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA'
);
-- ospf_ip's columns at 9, 10, 12, 13, 22, 29 and 30 of ospf_dev JOIN ospf_ip: ospf_dev has seven.
CREATE TABLE ospf_dev (
  dev_no LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE,
  device_id TEXT COLLATE NOCASE DEFAULT 'UA',
  virtual_link YESNO DEFAULT 0,
  transit_area LONG DEFAULT 0,
  vlink_to_router TEXT COLLATE NOCASE DEFAULT 'UA',
  spare TEXT COLLATE NOCASE DEFAULT ''
);
CREATE TABLE ospf_ip (
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'd',
  nwnum TEXT COLLATE NOCASE DEFAULT '',
  int_name TEXT COLLATE NOCASE,
  ip TEXT COLLATE NOCASE DEFAULT 'UA',
  mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  metric LONG DEFAULT 0,
  int_status YESNO DEFAULT 0,
  ref LONG DEFAULT 0,
  l2_isdn YESNO DEFAULT 0,
  l2_frame YESNO DEFAULT 0,
  osip_index LONG DEFAULT 0,
  int_area_num LONG DEFAULT 0,
  int_area_type TEXT COLLATE NOCASE DEFAULT 'UA',
  con_to_backbone YESNO DEFAULT 0,
  nxt_int_area_num LONG DEFAULT 0,
  nxt_int_area_type TEXT COLLATE NOCASE DEFAULT 'UA',
  nxt_con_to_backbone YESNO DEFAULT 0,
  nat_outside_int YESNO DEFAULT 0,
  in_acl_num LONG DEFAULT -1,
  out_acl_num LONG DEFAULT -1,
  nat_inside_int YESNO DEFAULT 0
);
CREATE TABLE eigrp_dev (
  dev_no LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE eigrp_ip (
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'd',
  nwnum TEXT COLLATE NOCASE DEFAULT '',
  int_name TEXT COLLATE NOCASE,
  ip TEXT COLLATE NOCASE DEFAULT 'UA',
  mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  metric LONG DEFAULT 0,
  int_status YESNO DEFAULT 0,
  ref LONG DEFAULT 0,
  l2_isdn YESNO DEFAULT 0,
  l2_frame YESNO DEFAULT 0,
  eiip_index LONG DEFAULT 0,
  nat_outside_int YESNO DEFAULT 0,
  in_acl_num LONG DEFAULT -1,
  out_acl_num LONG DEFAULT -1,
  nat_inside_int YESNO DEFAULT 0
);
CREATE TABLE eigrp_asnum (
  dev_no LONG DEFAULT 0,
  As_Num LONG DEFAULT 0
);
CREATE TABLE bgp_dev (
  dev_no LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE bgp_ip (
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'd',
  nwnum TEXT COLLATE NOCASE DEFAULT '',
  int_name TEXT COLLATE NOCASE,
  ip_add TEXT COLLATE NOCASE DEFAULT 'UA',
  mask_add TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  int_status YESNO DEFAULT 0,
  ref LONG DEFAULT 0,
  as_number LONG DEFAULT 0,
  local_pref LONG DEFAULT 0
);
CREATE TABLE bgp_negtbl (
  neg_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  neg_asnum LONG DEFAULT 0,
  neg_pass TEXT COLLATE NOCASE DEFAULT 'UA',
  weight LONG DEFAULT 0,
  peer_grpname TEXT COLLATE NOCASE DEFAULT 'UA',
  neg_conn YESNO DEFAULT 0,
  shutdown YESNO DEFAULT 0,
  ref LONG DEFAULT 0
);
CREATE TABLE redist_tbl (
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'd',
  eigrptorip YESNO DEFAULT 0,
  ospftorip YESNO DEFAULT 0,
  statictorip YESNO DEFAULT 0,
  riptoeigrp YESNO DEFAULT 0,
  ospftoeigrp YESNO DEFAULT 0,
  statictoeigrp YESNO DEFAULT 0,
  riptoospf YESNO DEFAULT 0,
  eigrptoospf YESNO DEFAULT 0,
  statictoospf YESNO DEFAULT 0,
  ref LONG DEFAULT 0
);
CREATE TABLE rout_map_tbl (
  routmap_name TEXT COLLATE NOCASE,
  nexthop_ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  acclist_num TEXT COLLATE NOCASE DEFAULT 'UA',
  metric TEXT COLLATE NOCASE DEFAULT 'UA',
  intname_set TEXT COLLATE NOCASE DEFAULT 'UA',
  nexthop_ipaddset TEXT COLLATE NOCASE DEFAULT 'UA',
  metric_set TEXT COLLATE NOCASE DEFAULT 'UA',
  weight_set TEXT COLLATE NOCASE DEFAULT 'UA',
  localpref_set TEXT COLLATE NOCASE DEFAULT 'UA',
  ref LONG DEFAULT 0,
  permit YESNO DEFAULT 0,
  seq_num LONG DEFAULT 0
);
CREATE TABLE staticroutedet (
  dest_ipadd TEXT COLLATE NOCASE,
  dest_mask TEXT COLLATE NOCASE,
  nexthop_ipadd TEXT COLLATE NOCASE,
  refdev LONG DEFAULT 0
);
CREATE TABLE temptbl (
  int_name TEXT COLLATE NOCASE,
  next_hop_devname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref LONG DEFAULT 0
);
CREATE TABLE sw_riplist (
  sub_dev TEXT COLLATE NOCASE,
  mast_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  mast_int TEXT COLLATE NOCASE,
  mast_dev TEXT COLLATE NOCASE
);
CREATE TABLE eth_iplist (
  master_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  sub_ip TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE MPLS_prot_det (
  dev_num LONG DEFAULT 0,
  interface_name TEXT COLLATE NOCASE,
  mplsen YESNO DEFAULT 0,
  mpls_protocol TEXT COLLATE NOCASE
);

-- IPv6.
CREATE TABLE IPV_Info (
  int_name TEXT COLLATE NOCASE,
  ip_fulladd TEXT COLLATE NOCASE DEFAULT 'UA',
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopip TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hopmask TEXT COLLATE NOCASE DEFAULT 'UA',
  nw_protocol TEXT COLLATE NOCASE DEFAULT 'd',
  ref LONG DEFAULT 0,
  int_index LONG DEFAULT 0,
  interface_id TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_entadd TEXT COLLATE NOCASE DEFAULT 'UA',
  link_localaddr TEXT COLLATE NOCASE DEFAULT 'UA',
  ipv6_enable YESNO DEFAULT 0
);
CREATE TABLE ipv6_eth_iplist (
  master_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  master_int TEXT COLLATE NOCASE,
  master_dev TEXT COLLATE NOCASE,
  sub_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  sub_dev TEXT COLLATE NOCASE
);
CREATE TABLE IPV6_eigrp_info (
  int_name TEXT COLLATE NOCASE,
  eigrp_num LONG DEFAULT 0,
  ref LONG DEFAULT 0,
  shut_down YESNO DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE IPV6_OSPF_Info (
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_area_num LONG DEFAULT 0,
  proc_id LONG DEFAULT 0,
  ref LONG DEFAULT 0,
  router_id TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE IPV6_rip_info (
  int_name TEXT COLLATE NOCASE,
  rip_name TEXT COLLATE NOCASE,
  ref LONG DEFAULT 0
);
CREATE TABLE IPV6_riprouter_info (
  maximum_path LONG DEFAULT 16,
  update_timer LONG DEFAULT 30,
  time_outs LONG DEFAULT 180,
  hold_down LONG DEFAULT 0,
  garbage_collection LONG DEFAULT 120,
  rip_name TEXT COLLATE NOCASE,
  ref LONG DEFAULT 0
);
CREATE TABLE ipv6_static_route (
  dest_ipadd TEXT COLLATE NOCASE,
  dest_mask TEXT COLLATE NOCASE,
  nexthop_ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  nexthop_interface TEXT COLLATE NOCASE DEFAULT 'UA',
  refdev LONG DEFAULT 0,
  destentip TEXT COLLATE NOCASE DEFAULT 'UA',
  destentnxthop TEXT COLLATE NOCASE DEFAULT 'UA'
);

-- Frame Relay; rec_index is added and dropped again while a file is loaded.
CREATE TABLE frame_device (
  dev_no LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE
);
CREATE TABLE frame_ip (
  int_index LONG DEFAULT 0,
  int_name TEXT COLLATE NOCASE,
  ref LONG DEFAULT 0
);
CREATE TABLE frame_map (
  map_id LONG DEFAULT 0,
  subint_num TEXT COLLATE NOCASE DEFAULT 'NA',
  subint_ip TEXT COLLATE NOCASE DEFAULT 'NA',
  subint_mask TEXT COLLATE NOCASE DEFAULT 'NA',
  protocol_name TEXT COLLATE NOCASE DEFAULT 'UA',
  dest_ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  dlci_num LONG DEFAULT 0,
  broadcast YESNO DEFAULT 0,
  frame_type TEXT COLLATE NOCASE DEFAULT 'NA',
  ref LONG DEFAULT 0,
  shutdown YESNO DEFAULT 0,
  description TEXT COLLATE NOCASE DEFAULT 'UA',
  encap_short TEXT COLLATE NOCASE DEFAULT 'UA'
);

-- NAT.
CREATE TABLE nat_dev (
  dev_no LONG DEFAULT 0,
  dev_name TEXT COLLATE NOCASE,
  nat_status LONG DEFAULT 0
);
CREATE TABLE nat_inout (
  inside_local TEXT COLLATE NOCASE DEFAULT 'UA',
  inside_global TEXT COLLATE NOCASE DEFAULT 'UA',
  outside_global TEXT COLLATE NOCASE DEFAULT 'UA',
  outside_local TEXT COLLATE NOCASE DEFAULT 'UA',
  ref LONG DEFAULT 0,
  in_gl_rprot TEXT COLLATE NOCASE DEFAULT 'd',
  out_gl_rprot TEXT COLLATE NOCASE DEFAULT 'd'
);
CREATE TABLE nat_pool (
  pool_name TEXT COLLATE NOCASE,
  beg_in_global TEXT COLLATE NOCASE DEFAULT 'UA',
  end_in_global TEXT COLLATE NOCASE DEFAULT 'UA',
  subnet_mask TEXT COLLATE NOCASE DEFAULT 'UA',
  accesslist_num LONG DEFAULT 0,
  glob_port TEXT COLLATE NOCASE DEFAULT 'd',
  dev_ref LONG DEFAULT 0
);

-- Access lists. The port columns of Ext_Aclist and Namd_Aclist_Det are read by position.
CREATE TABLE access_list (
  accesslist_num LONG DEFAULT 0,
  ip TEXT COLLATE NOCASE,
  wildcard_mask TEXT COLLATE NOCASE,
  deny YESNO DEFAULT 0,
  ref_devce LONG DEFAULT 0
);
CREATE TABLE Ext_Aclist (
  acl_num LONG DEFAULT 0,
  acl_pmt YESNO DEFAULT 0,
  acl_deny YESNO DEFAULT 0,
  prot_type TEXT COLLATE NOCASE,
  saddr TEXT COLLATE NOCASE,
  swcmask TEXT COLLATE NOCASE,
  soptr TEXT COLLATE NOCASE DEFAULT 'UA',
  sportno LONG DEFAULT 0,
  daddr TEXT COLLATE NOCASE,
  dwcmask TEXT COLLATE NOCASE,
  doptr TEXT COLLATE NOCASE DEFAULT 'UA',
  dportno LONG DEFAULT 0,
  ref_device LONG DEFAULT 0
);
CREATE TABLE Namd_Aclist (
  acl_name TEXT COLLATE NOCASE,
  out_acl_name TEXT COLLATE NOCASE DEFAULT 'UA',
  in_acl_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ref_dev LONG DEFAULT 0,
  intname TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE Namd_Aclist_Det (
  acl_pmt YESNO DEFAULT 0,
  acl_deny YESNO DEFAULT 0,
  prot_type TEXT COLLATE NOCASE DEFAULT 'UA',
  saddr TEXT COLLATE NOCASE DEFAULT 'UA',
  swcmask TEXT COLLATE NOCASE DEFAULT 'UA',
  soptr TEXT COLLATE NOCASE DEFAULT 'UA',
  sportno TEXT COLLATE NOCASE DEFAULT 'UA',
  daddr TEXT COLLATE NOCASE DEFAULT 'UA',
  dwcmask TEXT COLLATE NOCASE DEFAULT 'UA',
  doptr TEXT COLLATE NOCASE DEFAULT 'UA',
  dportno TEXT COLLATE NOCASE DEFAULT 'UA',
  ref_dev LONG DEFAULT 0
);

-- DHCP, VPN, HSRP, AAA and other device services.
CREATE TABLE dhcp_info_tbl (
  pool_name TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_add_range TEXT COLLATE NOCASE DEFAULT 'UA',
  mask_add TEXT COLLATE NOCASE DEFAULT 'UA',
  dns_serv_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  default_gate_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  domain_name TEXT COLLATE NOCASE DEFAULT 'UA',
  lease TEXT COLLATE NOCASE DEFAULT '0',
  dhcp_type TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_dev TEXT COLLATE NOCASE DEFAULT 'UA',
  next_hop_intname TEXT COLLATE NOCASE DEFAULT 'UA',
  ref LONG DEFAULT 0,
  spare TEXT COLLATE NOCASE,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  ip_add TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE tbl_vpninfo (
  dev_ref LONG DEFAULT 0,
  crypto_policyno LONG DEFAULT 0,
  crypto_authentication TEXT COLLATE NOCASE DEFAULT 'UA',
  crypto_encryption TEXT COLLATE NOCASE DEFAULT 'UA',
  crypto_hash TEXT COLLATE NOCASE DEFAULT 'UA',
  crypto_group TEXT COLLATE NOCASE DEFAULT 'UA',
  crypto_lifetime LONG DEFAULT 0,
  crypto_presharekey TEXT COLLATE NOCASE DEFAULT 'UA',
  crypto_peeraddress TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE tbl_vpntranformset_info (
  dev_ref LONG DEFAULT 0,
  transformset_name TEXT COLLATE NOCASE,
  encry_method TEXT COLLATE NOCASE,
  authentication_method TEXT COLLATE NOCASE
);
CREATE TABLE tbl_vpncryptomap_info (
  dev_ref LONG DEFAULT 0,
  map_name TEXT COLLATE NOCASE DEFAULT 'UA',
  peer_add TEXT COLLATE NOCASE DEFAULT 'UA',
  transformset_name TEXT COLLATE NOCASE DEFAULT 'UA',
  Acl_Name TEXT COLLATE NOCASE DEFAULT 'UA',
  int_name TEXT COLLATE NOCASE DEFAULT 'UA',
  seq_num LONG DEFAULT 0,
  lifetime LONG DEFAULT 0,
  int_ipadd TEXT COLLATE NOCASE DEFAULT 'UA',
  int_map_name TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE tbl_hsrpinfo (
  ref_dev LONG DEFAULT 0,
  standby_ip TEXT COLLATE NOCASE DEFAULT 'UA',
  standby_priority LONG DEFAULT 100,
  standby_grpno LONG DEFAULT 0,
  standby_peempt YESNO DEFAULT 0,
  standby_delay LONG DEFAULT 0,
  interface_name TEXT COLLATE NOCASE,
  virtual_macaddr TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE aaaservtbl (
  dev_no LONG DEFAULT 0,
  aaanewmodel YESNO DEFAULT 0,
  aaaauthen TEXT COLLATE NOCASE,
  aaaauthor TEXT COLLATE NOCASE,
  tacacshost TEXT COLLATE NOCASE,
  tacacskey TEXT COLLATE NOCASE,
  user_name TEXT COLLATE NOCASE,
  user_pass TEXT COLLATE NOCASE,
  previlege LONG DEFAULT 0
);
CREATE TABLE host_table (
  host_name TEXT COLLATE NOCASE,
  IPAddress TEXT COLLATE NOCASE,
  Dev_ref LONG DEFAULT 0
);
CREATE TABLE syslog_info (
  syslog_logging YESNO DEFAULT 0,
  syslog_host TEXT COLLATE NOCASE DEFAULT 'UA',
  syslog_traplevel TEXT COLLATE NOCASE DEFAULT 'UA',
  syslog_facility TEXT COLLATE NOCASE DEFAULT 'UA',
  syslog_timestamp YESNO DEFAULT 0,
  ref LONG DEFAULT 0
);
CREATE TABLE tbl_ntp (
  ntp_server TEXT COLLATE NOCASE DEFAULT 'UA',
  ntp_master LONG DEFAULT 0,
  ref LONG DEFAULT 0
);
CREATE TABLE tbl_passwd_limit (
  secpass_encryption YESNO DEFAULT 0,
  secpass_minlength LONG DEFAULT -1,
  ref LONG DEFAULT 0
);

-- Switches: VLANs, spanning tree, port security, MAC addresses.
CREATE TABLE vlan_info (
  vlan_num LONG DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE DEFAULT '',
  ref_dev LONG DEFAULT 0
);
CREATE TABLE mac_addr (
  vla_num LONG DEFAULT 0,
  mac_addr TEXT COLLATE NOCASE,
  type TEXT COLLATE NOCASE,
  ports TEXT COLLATE NOCASE
);
CREATE TABLE switch_macaddr (
  dev_name TEXT COLLATE NOCASE,
  mac_addr TEXT COLLATE NOCASE
);
CREATE TABLE port_security (
  port TEXT COLLATE NOCASE,
  mac_addr TEXT COLLATE NOCASE DEFAULT 'UA',
  violation_mode TEXT COLLATE NOCASE DEFAULT 'UA',
  port_security YESNO DEFAULT 0,
  max_macaddr TEXT COLLATE NOCASE DEFAULT 'UA',
  sticky_macaddr TEXT COLLATE NOCASE DEFAULT 'UA',
  ref LONG DEFAULT 0,
  aging_time LONG DEFAULT 0
);
CREATE TABLE stp_info (
  devnum LONG DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  switch_priority LONG DEFAULT 32768,
  hello_time LONG DEFAULT 2,
  forward_time LONG DEFAULT 15,
  max_age LONG DEFAULT 20,
  diameter LONG DEFAULT 7,
  vlan_cost LONG DEFAULT 19,
  vlan_portpriority LONG DEFAULT 128,
  port_priority LONG DEFAULT 128,
  sp_mode TEXT COLLATE NOCASE DEFAULT 'pvst',
  sp_endis YESNO DEFAULT 1,
  root_switch YESNO DEFAULT 0,
  uplink_fast YESNO DEFAULT 0,
  backbone_fast YESNO DEFAULT 0,
  port_fast YESNO DEFAULT 0
);
CREATE TABLE stp_portinfo (
  devnum LONG DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  ports TEXT COLLATE NOCASE,
  port_cost LONG DEFAULT 19,
  port_priority LONG DEFAULT 128
);
CREATE TABLE pvst_info (
  devnum LONG DEFAULT 0,
  devname TEXT COLLATE NOCASE,
  vlan_num LONG DEFAULT 0,
  vlan_name TEXT COLLATE NOCASE,
  switch_priority LONG DEFAULT 32768,
  hello_time LONG DEFAULT 2,
  forward_time LONG DEFAULT 15,
  max_age LONG DEFAULT 20,
  sp_endis YESNO DEFAULT 1,
  root_switch YESNO DEFAULT 0
);
CREATE TABLE tempstp (
  devname TEXT COLLATE NOCASE,
  ports TEXT COLLATE NOCASE,
  rootswitch YESNO DEFAULT 0,
  rootport YESNO DEFAULT 0,
  desport YESNO DEFAULT 0
);
CREATE TABLE temppvst (
  devname TEXT COLLATE NOCASE,
  ports TEXT COLLATE NOCASE,
  rootswitch YESNO DEFAULT 0,
  rootport YESNO DEFAULT 0,
  desport YESNO DEFAULT 0,
  vlannum LONG DEFAULT 0
);

-- PCs.
CREATE TABLE pcipv4prop (
  hostname TEXT COLLATE NOCASE,
  interfacetype TEXT COLLATE NOCASE,
  ipadd TEXT COLLATE NOCASE DEFAULT '',
  maskadd TEXT COLLATE NOCASE DEFAULT '',
  defgateway TEXT COLLATE NOCASE DEFAULT '',
  pref_dns TEXT COLLATE NOCASE DEFAULT '',
  alt_dns TEXT COLLATE NOCASE DEFAULT '',
  ipautomatic YESNO DEFAULT 0,
  dnsautomatic YESNO DEFAULT 0,
  macaddr TEXT COLLATE NOCASE DEFAULT ''
);

-- The network designer's drawing. sub_int_det follows ip in the joins, its columns at 13-21.
CREATE TABLE ip (
  interfacetype TEXT COLLATE NOCASE,
  ipadd TEXT COLLATE NOCASE DEFAULT '',
  maskadd TEXT COLLATE NOCASE DEFAULT '',
  hostname TEXT COLLATE NOCASE,
  connected YESNO DEFAULT 0,
  todevice TEXT COLLATE NOCASE DEFAULT 'UA',
  tointerface TEXT COLLATE NOCASE DEFAULT 'UA',
  lineno LONG DEFAULT 0,
  int_category TEXT COLLATE NOCASE,
  label_x LONG DEFAULT 0,
  label_y LONG DEFAULT 0,
  ip_index LONG DEFAULT 0,
  conn_type TEXT COLLATE NOCASE DEFAULT 'UA'
);
CREATE TABLE sub_int_det (
  sun_int_num LONG DEFAULT 0,
  todevice TEXT COLLATE NOCASE DEFAULT 'UA',
  tointerface TEXT COLLATE NOCASE DEFAULT 'UA',
  lineno LONG DEFAULT 0,
  label_x LONG DEFAULT 0,
  label_y LONG DEFAULT 0,
  ref LONG DEFAULT 0,
  spare TEXT COLLATE NOCASE,
  to_sub_int_num LONG DEFAULT 0
);
CREATE TABLE linestart_endx (
  hostname TEXT COLLATE NOCASE,
  stx YESNO DEFAULT 0,
  endx YESNO DEFAULT 0,
  lineno LONG DEFAULT 0,
  interface_name TEXT COLLATE NOCASE
);

-- Per-device settings and their initial values ('nill' = not set).
-- linevty_pass comes before hostname, and hostname before telnetsession_id: the telnet login
-- (modcon.TelnetSessionVtyLogin.vb condtocheckfor_vtypassword) and resume (modcon.TelnetResumeAndPing.vb) read these rows in this order.
INSERT INTO config_template (Config_Variable, default_value) VALUES ('linevty_pass', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('hostname', 'Router');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('startup-config', 'fncopy');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('banner', 'Unassigned');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('default_gateway', 'Unassigned');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('enable_password', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('secret_password', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('lineconsole_pass', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('lineaux_pass', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('user_name', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('user_pass', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('telnetsession_id', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('telneted_host1', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('telneted_host2', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('telneted_host3', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('host_name', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('host_ip', 'nill');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('cdp_enabled', 'enable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('cdp_send', '60');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('cdp_holdtime', '180');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('cdp_advertise', 'enabled');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('ip_cef', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('unicast_routing', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('loopback_int', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('accesslist_num', 'Not Set');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('dlist_type', 'Not Set');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('isdn_switch_type', 'Not Set');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('vtp_mode', 'server');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('vtp_domain', 'NA');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('vtp_pass', 'NA');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('vtp_prun', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet1_ip_address', 'Unassigned');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet1_dec_mask', 'Unassigned');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet1_shutdown', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet1_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet1_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('Ethernet0_ip_address', 'Unassigned');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('Ethernet0_dec_mask', 'Unassigned');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/1_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/2_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/3_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/4_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/5_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/6_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/7_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/8_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/9_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/10_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/11_shutdown', 'up');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_vlan', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_security', 'disable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_sec_max', '1');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_sec_violat_mode', 'shutdown');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_trunk_opmode', 'static access');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_trunk_admode', 'dynamic desirable');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_line', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_prot', 'down');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_speed', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_dtype', 'auto');
INSERT INTO config_template (Config_Variable, default_value) VALUES ('FastEthernet0/12_shutdown', 'up');

-- The designer's palette (frmdesmain.CloseSaveNetMapDeviceTree.vb). Configurable models offer WAN slots beside the
-- default slot. image_path: a picture in the program folder.
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (1, 'Router', '805', 0, 'Serial router: 1 Ethernet, 1 Serial', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (2, 'Router', '806', 0, 'Broadband router: 2 Ethernet', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (3, 'Router', '1710', 0, 'Security router: 1 FastEthernet, 1 Ethernet', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (4, 'Router', '1720', 0, 'Access router: 1 FastEthernet, 2 Serial', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (5, 'Router', '1905', 1, 'Serial integrated services router: 1 FastEthernet, one WAN slot', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (6, 'Router', '1921', 1, 'Integrated services router: 2 FastEthernet, two WAN slots', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (7, 'Router', '1941', 1, 'Integrated services router: 2 FastEthernet, two WAN slots', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (8, 'Router', '2501', 0, 'Access router: 1 Ethernet, 2 Serial', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (9, 'Router', '2503', 0, 'Access router: 1 Ethernet, 2 Serial, 1 ISDN BRI', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (10, 'Router', '2610XM', 1, 'Modular router: 1 FastEthernet, two WAN slots', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (11, 'Router', '2611XM', 1, 'Modular router: 2 FastEthernet, two WAN slots', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (12, 'Router', '2620XM', 1, 'Modular router: 1 FastEthernet, two WAN slots', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (13, 'Router', '2621XM', 1, 'Modular router: 2 FastEthernet, two WAN slots', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (14, 'Router', '3620', 0, 'Modular router: 2 Ethernet, 4 Serial', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (15, 'Router', '3640', 0, 'Modular router: 2 FastEthernet, 4 Serial', 'router.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (16, 'Switch', '1912', 0, 'Switch: 12 Ethernet ports', 'switch.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (17, 'Switch', '2950', 0, 'Switch: 12 FastEthernet ports', 'switch.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (18, 'Switch', '2960-8TC-L', 0, 'Switch: 8 FastEthernet ports', 'switch.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (19, 'Switch', '2960-24TT-L', 0, 'Switch: 24 FastEthernet ports', 'switch.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (20, 'Switch', '2970G-24T', 0, 'Switch: 24 Gigabit Ethernet ports', 'switch.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (21, 'Switch', '2960S-24PS-L', 0, 'Switch: 24 Gigabit Ethernet ports', 'switch.png');
INSERT INTO device_models (device_index, device_name, device_model, configure, description, image_path) VALUES (22, 'PC', 'PC', 0, 'Personal computer: 1 Ethernet', 'pc.png');
INSERT INTO devicetemplate (device_index, device) VALUES (1, '805');
INSERT INTO devicetemplate (device_index, device) VALUES (2, '806');
INSERT INTO devicetemplate (device_index, device) VALUES (3, '1710');
INSERT INTO devicetemplate (device_index, device) VALUES (4, '1720');
INSERT INTO devicetemplate (device_index, device) VALUES (5, '1905');
INSERT INTO devicetemplate (device_index, device) VALUES (6, '1921');
INSERT INTO devicetemplate (device_index, device) VALUES (7, '1941');
INSERT INTO devicetemplate (device_index, device) VALUES (8, '2501');
INSERT INTO devicetemplate (device_index, device) VALUES (9, '2503');
INSERT INTO devicetemplate (device_index, device) VALUES (10, '2610XM');
INSERT INTO devicetemplate (device_index, device) VALUES (11, '2611XM');
INSERT INTO devicetemplate (device_index, device) VALUES (12, '2620XM');
INSERT INTO devicetemplate (device_index, device) VALUES (13, '2621XM');
INSERT INTO devicetemplate (device_index, device) VALUES (14, '3620');
INSERT INTO devicetemplate (device_index, device) VALUES (15, '3640');
INSERT INTO devicetemplate (device_index, device) VALUES (16, '1912');
INSERT INTO devicetemplate (device_index, device) VALUES (17, '2950');
INSERT INTO devicetemplate (device_index, device) VALUES (18, '2960-8TC-L');
INSERT INTO devicetemplate (device_index, device) VALUES (19, '2960-24TT-L');
INSERT INTO devicetemplate (device_index, device) VALUES (20, '2970G-24T');
INSERT INTO devicetemplate (device_index, device) VALUES (21, '2960S-24PS-L');
INSERT INTO devicetemplate (device_index, device) VALUES (22, 'PC');
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (1, 'default_slot', 1);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (2, 'default_slot', 2);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (3, 'default_slot', 3);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (4, 'default_slot', 4);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (5, 'default_slot', 5);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (6, 'WAN Slot 0', 5);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (7, 'default_slot', 6);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (8, 'WAN Slot 0', 6);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (9, 'WAN Slot 1', 6);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (10, 'default_slot', 7);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (11, 'WAN Slot 0', 7);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (12, 'WAN Slot 1', 7);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (13, 'default_slot', 8);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (14, 'default_slot', 9);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (15, 'default_slot', 10);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (16, 'WAN Slot 0', 10);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (17, 'WAN Slot 1', 10);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (18, 'default_slot', 11);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (19, 'WAN Slot 0', 11);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (20, 'WAN Slot 1', 11);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (21, 'default_slot', 12);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (22, 'WAN Slot 0', 12);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (23, 'WAN Slot 1', 12);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (24, 'default_slot', 13);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (25, 'WAN Slot 0', 13);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (26, 'WAN Slot 1', 13);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (27, 'default_slot', 14);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (28, 'default_slot', 15);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (29, 'default_slot', 16);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (30, 'default_slot', 17);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (31, 'default_slot', 18);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (32, 'default_slot', 19);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (33, 'default_slot', 20);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (34, 'default_slot', 21);
INSERT INTO slot_info (slot_index, slot_number, ref) VALUES (35, 'default_slot', 22);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 1, 1);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 1, 1);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 2, 2);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 1, 3);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 1, 3);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 1, 4);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 4);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 1, 5);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 6);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 2, 7);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 8);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 9);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 2, 10);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 11);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 12);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 1, 13);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 13);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 1, 14);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 14);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('IsdnBri', 1, 14);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 1, 15);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 16);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 17);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 2, 18);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 19);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 20);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 1, 21);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 22);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 23);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 2, 24);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 25);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 2, 26);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 2, 27);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 4, 27);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 2, 28);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Serial', 4, 28);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 12, 29);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 12, 30);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 8, 31);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('FastEthernet', 24, 32);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('GigabitEthernet', 24, 33);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('GigabitEthernet', 24, 34);
INSERT INTO interface_info (interface_type, interface_num, ref) VALUES ('Ethernet', 1, 35);

-- Named ports of extended access lists.
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('ECHO', 7);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('DISCARD', 9);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('DAYTIME', 13);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('CHARGEN', 19);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('FTP-DATA', 20);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('FTP', 21);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('TELNET', 23);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('SMTP', 25);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('TIME', 37);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('NAMESERVER', 42);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('WHOIS', 43);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('TACACS', 49);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('DOMAIN', 53);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('BOOTPS', 67);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('BOOTPC', 68);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('TFTP', 69);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('GOPHER', 70);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('FINGER', 79);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('WWW', 80);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('HOSTNAME', 101);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('POP2', 109);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('POP3', 110);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('SUNRPC', 111);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('IDENT', 113);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('NNTP', 119);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('NTP', 123);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('NETBIOS-NS', 137);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('NETBIOS-DGM', 138);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('NETBIOS-SS', 139);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('SNMP', 161);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('SNMPTRAP', 162);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('BGP', 179);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('IRC', 194);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('EXEC', 512);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('LOGIN', 513);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('CMD', 514);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('SYSLOG', 514);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('LPD', 515);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('TALK', 517);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('RIP', 520);
INSERT INTO Protocols (Prot_name, Prot_num) VALUES ('UUCP', 540);

-- Which typed command each transport protocol of an access list matches.
INSERT INTO Protocol_match (match_id, trans_prot, app_command) VALUES (1, 'icmp', 'ping');
INSERT INTO Protocol_match (match_id, trans_prot, app_command) VALUES (2, 'tcp', 'telnet');
INSERT INTO Protocol_match (match_id, trans_prot, app_command) VALUES (3, 'udp', 'traceroute');

-- The lab BranchLAN on the default network (defaultr.exp): R1 is named Branch1 and gets a LAN on
-- FastEthernet0/1, static routes join it to R3's LAN, and R2 saves its configuration. corans is
-- the text a task window compares: the host name (frmdevproperties), interface#address#mask
-- (frminterfacefeatureedit), prefix#mask#next hop (frmipstaticroute), the command (main window).
INSERT INTO Lab_GUIExercises (labind, lab_name, lab_description) VALUES (1, 'BranchLAN', 'Branch LAN on R1, routed to the LAN of R3');
INSERT INTO Lab_GUIAnswers (labind, devname, labsuccess) VALUES (1, 'R1', 0);
INSERT INTO Lab_GUIAnswers (labind, devname, labsuccess) VALUES (1, 'R2', 0);
INSERT INTO LabGUI_CorAnswers (labind, devname, question, corans, userans, answer_type) VALUES (1, 'R1', 'hostname', 'Branch1', 0, 'hostname');
INSERT INTO LabGUI_CorAnswers (labind, devname, question, corans, userans, answer_type) VALUES (1, 'R1', 'FastEthernet0/1', 'FastEthernet0/1#192.168.10.1#255.255.255.0', 0, 'staticipadd');
INSERT INTO LabGUI_CorAnswers (labind, devname, question, corans, userans, answer_type) VALUES (1, 'R1', 'ip route', '192.168.3.0#255.255.255.0#10.0.0.2', 0, 'staticroute');
INSERT INTO LabGUI_CorAnswers (labind, devname, question, corans, userans, answer_type) VALUES (1, 'R2', 'ip route', '192.168.10.0#255.255.255.0#10.0.0.1', 0, 'staticroute');
INSERT INTO LabGUI_CorAnswers (labind, devname, question, corans, userans, answer_type) VALUES (1, 'R2', 'copy running-config startup-config', 'copy running-config startup-config', 0, 'command');
