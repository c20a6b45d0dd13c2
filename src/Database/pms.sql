-- Main database (Access file pms*.accdb; here SQLite, see DESIGN.md): every table the
-- library reads or writes, with the columns its SQL names. Numbers default to 0.

CREATE TABLE [adjustvalue] (
  [amount] DOUBLE DEFAULT 0,
  [fromno] DOUBLE DEFAULT 0,
  [orderby] DOUBLE DEFAULT 0,
  [tono] DOUBLE DEFAULT 0,
  [totype] TEXT COLLATE NOCASE,
  [type] TEXT COLLATE NOCASE
);
CREATE TABLE [area] (
  [areano] INTEGER DEFAULT 0,
  [stateno] INTEGER DEFAULT 0
);
CREATE TABLE [challan] (
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [challandetail] (
  [invno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0
);
CREATE TABLE [company] (
  [address1] TEXT COLLATE NOCASE,
  [cname] TEXT COLLATE NOCASE,
  [phone1] TEXT COLLATE NOCASE,
  [prefix] TEXT COLLATE NOCASE,
  [yearfrom] DATETIME,
  [yearto] DATETIME
);
CREATE TABLE [credit] (
  [amount] DOUBLE DEFAULT 0,
  [creditdate] DATETIME,
  [creditno] TEXT COLLATE NOCASE,
  [gross] DOUBLE DEFAULT 0,
  [lessdiscount] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [creditdetail] (
  [amount] DOUBLE DEFAULT 0,
  [creditno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [status] INTEGER DEFAULT 0
);
CREATE TABLE [cusparty] (
  [checkvalue] TEXT COLLATE NOCASE,
  [cuspartyno] INTEGER DEFAULT 0,
  [grid1] TEXT COLLATE NOCASE,
  [grid2] TEXT COLLATE NOCASE,
  [grid3] TEXT COLLATE NOCASE,
  [grid4] TEXT COLLATE NOCASE,
  [reportname] TEXT COLLATE NOCASE,
  [textvalue] TEXT COLLATE NOCASE
);
CREATE TABLE [debit] (
  [amount] DOUBLE DEFAULT 0,
  [gross] DOUBLE DEFAULT 0,
  [lessdiscount] DOUBLE DEFAULT 0
);
CREATE TABLE [district] (
  [areano] INTEGER DEFAULT 0,
  [districtname] TEXT COLLATE NOCASE,
  [districtno] INTEGER DEFAULT 0
);
CREATE TABLE [emi] (
  [calculationon] TEXT COLLATE NOCASE,
  [createdate] DATETIME,
  [emiaccount] TEXT COLLATE NOCASE,
  [emiamountmonthly] DOUBLE DEFAULT 0,
  [emiduedateday] INTEGER DEFAULT 0,
  [emino] INTEGER DEFAULT 0,
  [emistartdate] DATETIME,
  [emitype] TEXT COLLATE NOCASE,
  [interestac] DOUBLE DEFAULT 0,
  [interestamount] DOUBLE DEFAULT 0,
  [invno] TEXT COLLATE NOCASE,
  [invtype] TEXT COLLATE NOCASE,
  [isjournal] DOUBLE DEFAULT 0,
  [loanamount] DOUBLE DEFAULT 0,
  [mobileno] TEXT COLLATE NOCASE,
  [noifemi] DOUBLE DEFAULT 0,
  [partyname] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0,
  [processingfee] DOUBLE DEFAULT 0,
  [procfeejrl] DOUBLE DEFAULT 0,
  [procfeemno] TEXT COLLATE NOCASE,
  [procfreeac] DOUBLE DEFAULT 0,
  [rateofinterest] DOUBLE DEFAULT 0,
  [remarks] TEXT COLLATE NOCASE,
  [totalemiamount] DOUBLE DEFAULT 0
);
CREATE TABLE [emidetail] (
  [emiamount] DOUBLE DEFAULT 0,
  [emimonth] DOUBLE DEFAULT 0,
  [emino] INTEGER DEFAULT 0,
  [interestamount] DOUBLE DEFAULT 0,
  [jrlno] TEXT COLLATE NOCASE,
  [monthno] INTEGER DEFAULT 0,
  [ostprincipal] DOUBLE DEFAULT 0,
  [principalemiamount] DOUBLE DEFAULT 0
);
CREATE TABLE [factorymaster] (
  [factoryname] TEXT COLLATE NOCASE,
  [factoryno] INTEGER DEFAULT 0
);
CREATE TABLE [factoryproductdetails] (
  [factoryno] INTEGER DEFAULT 0,
  [pno1] INTEGER DEFAULT 0
);
CREATE TABLE [factoryvehicledetail] (
  [factoryno] INTEGER DEFAULT 0,
  [vehicleno] INTEGER DEFAULT 0
);
CREATE TABLE [footerdetail] (
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [groupaccount] (
  [groupaccno] INTEGER DEFAULT 0,
  [groupname] TEXT COLLATE NOCASE
);
CREATE TABLE [internalpara] (
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [invmaxno] (
  [itype] TEXT COLLATE NOCASE,
  [maxinvdate] DATETIME,
  [seriesn] TEXT COLLATE NOCASE,
  [sno] TEXT COLLATE NOCASE
);
CREATE TABLE [journal] (
  [cleardate] DATETIME,
  [csno] INTEGER DEFAULT 0,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [mop] TEXT COLLATE NOCASE,
  [narration] TEXT COLLATE NOCASE,
  [noofitem] INTEGER DEFAULT 0
);
CREATE TABLE [journaldetail] (
  [acctype] TEXT COLLATE NOCASE,
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [mno2] INTEGER DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [loanallotment] (
  [bankac] DOUBLE DEFAULT 0,
  [documents] TEXT COLLATE NOCASE,
  [finecalcon] DOUBLE DEFAULT 0,
  [finecalctype] TEXT COLLATE NOCASE,
  [fineperamt] DOUBLE DEFAULT 0,
  [interestac] DOUBLE DEFAULT 0,
  [interestduesdate] DATETIME,
  [interestrate] DOUBLE DEFAULT 0,
  [interesttype] TEXT COLLATE NOCASE,
  [jrlno] TEXT COLLATE NOCASE,
  [loanamount] DOUBLE DEFAULT 0,
  [loanclosed] INTEGER DEFAULT 0,
  [loandate] DATETIME,
  [loanid] INTEGER DEFAULT 0,
  [loanstyle] INTEGER DEFAULT 0,
  [loantenure] INTEGER DEFAULT 0,
  [loantype] TEXT COLLATE NOCASE,
  [narration] TEXT COLLATE NOCASE,
  [paymentmode] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0,
  [penaltyac] DOUBLE DEFAULT 0,
  [penaltyday] INTEGER DEFAULT 0,
  [principalac] DOUBLE DEFAULT 0,
  [salesmanno] INTEGER DEFAULT 0
);
CREATE TABLE [loancloser] (
  [closedate] DATETIME,
  [closeid] INTEGER DEFAULT 0,
  [documentremarks] TEXT COLLATE NOCASE,
  [remarks] TEXT COLLATE NOCASE
);
CREATE TABLE [loaninterest] (
  [fromdate] DATETIME,
  [intdate] DATETIME,
  [noofitems] INTEGER DEFAULT 0,
  [srno] INTEGER DEFAULT 0,
  [todate] DATETIME
);
CREATE TABLE [loaninterestclub] (
  [clubdate] DATETIME,
  [clubfrom] DOUBLE DEFAULT 0,
  [noofitems] INTEGER DEFAULT 0,
  [srno] INTEGER DEFAULT 0
);
CREATE TABLE [loaninterestclubdetail] (
  [createdate] DATETIME,
  [duesamt] DOUBLE DEFAULT 0,
  [finalinterest] DOUBLE DEFAULT 0,
  [fromperiod] DOUBLE DEFAULT 0,
  [interest] DOUBLE DEFAULT 0,
  [interestamt] DOUBLE DEFAULT 0,
  [interestsrno] INTEGER DEFAULT 0,
  [jrlno] TEXT COLLATE NOCASE,
  [loanid] INTEGER DEFAULT 0,
  [paidamt] DOUBLE DEFAULT 0,
  [srno] INTEGER DEFAULT 0,
  [toperiod] DOUBLE DEFAULT 0
);
CREATE TABLE [loaninterestdetail] (
  [createdate] DATETIME,
  [finalinterest] DOUBLE DEFAULT 0,
  [interestamount] DOUBLE DEFAULT 0,
  [jrlno] TEXT COLLATE NOCASE,
  [loanid] INTEGER DEFAULT 0,
  [srno] INTEGER DEFAULT 0
);
CREATE TABLE [mailsmssetting] (
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [mjournal] (
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE
);
CREATE TABLE [mjournaldetail] (
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [mno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [money] (
  [csno] INTEGER DEFAULT 0,
  [fromwhere] TEXT COLLATE NOCASE,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [mop] TEXT COLLATE NOCASE,
  [narration] TEXT COLLATE NOCASE,
  [noofitem] INTEGER DEFAULT 0,
  [numberd] DOUBLE DEFAULT 0,
  [salespersonno] DOUBLE DEFAULT 0
);
CREATE TABLE [moneydetail] (
  [acctype] TEXT COLLATE NOCASE,
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [padjustment] DOUBLE DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [openingbalance] (
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [operator] (
  [password] TEXT COLLATE NOCASE,
  [sno] INTEGER DEFAULT 0,
  [username] TEXT COLLATE NOCASE
);
CREATE TABLE [operatorrightsdetail] (
  [sno] INTEGER DEFAULT 0,
  [username] TEXT COLLATE NOCASE
);
CREATE TABLE [orderin] (
  [calculationon] TEXT COLLATE NOCASE,
  [date] DATETIME,
  [footer] TEXT COLLATE NOCASE,
  [gross] DOUBLE DEFAULT 0,
  [narration] TEXT COLLATE NOCASE,
  [noofitem] INTEGER DEFAULT 0,
  [ordershift] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [prodwisetax] TEXT COLLATE NOCASE,
  [roundedoff] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [total] DOUBLE DEFAULT 0,
  [webordercounter] INTEGER DEFAULT 0,
  [webtosale] TEXT COLLATE NOCASE
);
CREATE TABLE [orderindetail] (
  [amount] DOUBLE DEFAULT 0,
  [batchno] TEXT COLLATE NOCASE,
  [factoryno] INTEGER DEFAULT 0,
  [mrp] DOUBLE DEFAULT 0,
  [netamount] DOUBLE DEFAULT 0,
  [netrate] DOUBLE DEFAULT 0,
  [packing] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [rate] DOUBLE DEFAULT 0,
  [releaseqty] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [tax] DOUBLE DEFAULT 0,
  [taxper] DOUBLE DEFAULT 0,
  [vehicleno] INTEGER DEFAULT 0
);
CREATE TABLE [pack] (
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE
);
CREATE TABLE [packdetail] (
  [convqty] DOUBLE DEFAULT 0,
  [freequantity] DOUBLE DEFAULT 0,
  [invno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [repqty] DOUBLE DEFAULT 0
);
CREATE TABLE [parameter] (
  [decimalupto] DOUBLE DEFAULT 0
);
CREATE TABLE [parameter2] (
  [fieldname1] TEXT COLLATE NOCASE,
  [fieldvalue1] TEXT COLLATE NOCASE,
  [filedvalue2] TEXT COLLATE NOCASE
);
CREATE TABLE [party] (
  [accounttype] TEXT COLLATE NOCASE,
  [address1] TEXT COLLATE NOCASE,
  [address2] TEXT COLLATE NOCASE,
  [address3] TEXT COLLATE NOCASE,
  [areano] INTEGER DEFAULT 0,
  [billingon] TEXT COLLATE NOCASE,
  [bname] TEXT COLLATE NOCASE,
  [bstno] TEXT COLLATE NOCASE,
  [city] TEXT COLLATE NOCASE,
  [contactperson] TEXT COLLATE NOCASE,
  [credit] DOUBLE DEFAULT 0,
  [creditdays] DOUBLE DEFAULT 0,
  [creditlimit] DOUBLE DEFAULT 0,
  [cropening] DOUBLE DEFAULT 0,
  [cstno] TEXT COLLATE NOCASE,
  [debit] DOUBLE DEFAULT 0,
  [defaultcashcredit] DOUBLE DEFAULT 0,
  [dl2valid] TEXT COLLATE NOCASE,
  [dlno] TEXT COLLATE NOCASE,
  [dlno2] TEXT COLLATE NOCASE,
  [dropening] DOUBLE DEFAULT 0,
  [email] TEXT COLLATE NOCASE,
  [faxno] TEXT COLLATE NOCASE,
  [foodlicenceno] TEXT COLLATE NOCASE,
  [foodlicenseexpdate] DATETIME,
  [groupaccno] INTEGER DEFAULT 0,
  [gstintype] TEXT COLLATE NOCASE,
  [less] DOUBLE DEFAULT 0,
  [mobileno] TEXT COLLATE NOCASE,
  [msrno] INTEGER DEFAULT 0,
  [partydistrict] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [phone1] TEXT COLLATE NOCASE,
  [phone2] TEXT COLLATE NOCASE,
  [phone3] TEXT COLLATE NOCASE,
  [pincode] DOUBLE DEFAULT 0,
  [placeofdelivery] DOUBLE DEFAULT 0,
  [pname] TEXT COLLATE NOCASE,
  [prefby] DOUBLE DEFAULT 0,
  [printname] TEXT COLLATE NOCASE,
  [prodrateyesno] DOUBLE DEFAULT 0,
  [staffperson] DOUBLE DEFAULT 0,
  [state] DOUBLE DEFAULT 0,
  [statecode] DOUBLE DEFAULT 0,
  [stateno] INTEGER DEFAULT 0,
  [status] INTEGER DEFAULT 0,
  [transport] TEXT COLLATE NOCASE,
  [validupto1] TEXT COLLATE NOCASE,
  [validupto2] TEXT COLLATE NOCASE
);
CREATE TABLE [partydetailrate] (
  [pcode] INTEGER DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [rate] DOUBLE DEFAULT 0
);
CREATE TABLE [penalty] (
  [jrlno] TEXT COLLATE NOCASE,
  [loanid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [sdate] DATETIME,
  [sno] INTEGER DEFAULT 0,
  [totalamount] DOUBLE DEFAULT 0
);
CREATE TABLE [penaltydetail] (
  [duedate] DATETIME,
  [interestamount] DOUBLE DEFAULT 0,
  [loandate] DATETIME,
  [penaltyamount] DOUBLE DEFAULT 0,
  [principalamount] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [prodstockopening] (
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0
);
CREATE TABLE [product] (
  [groupname] TEXT COLLATE NOCASE,
  [gstprodcategory] TEXT COLLATE NOCASE,
  [pname] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [productprintname] TEXT COLLATE NOCASE
);
CREATE TABLE [purchase] (
  [exciseamt] DOUBLE DEFAULT 0,
  [invamt] DOUBLE DEFAULT 0,
  [kotamt] DOUBLE DEFAULT 0,
  [otheradj] DOUBLE DEFAULT 0,
  [proddis] DOUBLE DEFAULT 0,
  [total] DOUBLE DEFAULT 0
);
CREATE TABLE [purchasedetail] (
  [invno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0
);
CREATE TABLE [quotation] (
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [replacein] (
  [creditdate] DATETIME,
  [creditno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [replaceindetail] (
  [amount] DOUBLE DEFAULT 0,
  [creditno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [status] INTEGER DEFAULT 0
);
CREATE TABLE [sale] (
  [gross] DOUBLE DEFAULT 0,
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0,
  [prodwisediscount] DOUBLE DEFAULT 0,
  [total] DOUBLE DEFAULT 0
);
CREATE TABLE [saledetail] (
  [godownname] TEXT COLLATE NOCASE,
  [invno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0
);
CREATE TABLE [salesreturndetail] (
  [amount] DOUBLE DEFAULT 0,
  [creditno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [status] INTEGER DEFAULT 0
);
CREATE TABLE [scheme] (
  [pno1] INTEGER DEFAULT 0
);
CREATE TABLE [statemaster] (
  [statecode] DOUBLE DEFAULT 0,
  [statename] TEXT COLLATE NOCASE
);
CREATE TABLE [stock] (
  [batchno] TEXT COLLATE NOCASE,
  [fquantity] DOUBLE DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0
);
CREATE TABLE [stockgodown] (
  [quantity] DOUBLE DEFAULT 0
);
CREATE TABLE [taxplan] (
  [taxplanname] TEXT COLLATE NOCASE,
  [taxplanno] INTEGER DEFAULT 0
);
CREATE TABLE [temp1] (
  [ddate1] DOUBLE DEFAULT 0,
  [ddate2] DOUBLE DEFAULT 0,
  [ddouble] DOUBLE DEFAULT 0,
  [ddouble1] DOUBLE DEFAULT 0,
  [dinteger] DOUBLE DEFAULT 0,
  [dinteger1] DOUBLE DEFAULT 0,
  [dlong] DOUBLE DEFAULT 0,
  [dlong1] DOUBLE DEFAULT 0,
  [dstring] TEXT COLLATE NOCASE,
  [dstring1] TEXT COLLATE NOCASE,
  [dstring10] TEXT COLLATE NOCASE,
  [dstring2] TEXT COLLATE NOCASE,
  [dstring3] TEXT COLLATE NOCASE,
  [dstring4] TEXT COLLATE NOCASE,
  [dstring5] TEXT COLLATE NOCASE,
  [dstring6] TEXT COLLATE NOCASE,
  [dstring7] TEXT COLLATE NOCASE,
  [dstring8] TEXT COLLATE NOCASE,
  [dstring9] TEXT COLLATE NOCASE,
  [pdouble1] DOUBLE DEFAULT 0,
  [pdouble2] DOUBLE DEFAULT 0,
  [pdouble3] DOUBLE DEFAULT 0,
  [pdouble4] DOUBLE DEFAULT 0,
  [pdouble5] DOUBLE DEFAULT 0
);
CREATE TABLE [transferin] (
  [exciseamt] DOUBLE DEFAULT 0,
  [invamt] DOUBLE DEFAULT 0,
  [invno] TEXT COLLATE NOCASE,
  [kotamt] DOUBLE DEFAULT 0,
  [postinginaccount] TEXT COLLATE NOCASE,
  [proddis] DOUBLE DEFAULT 0,
  [total] DOUBLE DEFAULT 0
);
CREATE TABLE [transferout] (
  [gross] DOUBLE DEFAULT 0,
  [invno] TEXT COLLATE NOCASE,
  [postinginaccount] TEXT COLLATE NOCASE,
  [total] DOUBLE DEFAULT 0
);
CREATE TABLE [userlog] (
  [cname] TEXT COLLATE NOCASE,
  [entrymode] TEXT COLLATE NOCASE,
  [recno] TEXT COLLATE NOCASE,
  [remarksstyle] TEXT COLLATE NOCASE,
  [rtype] TEXT COLLATE NOCASE,
  [udate] DATETIME,
  [userlognumber] INTEGER DEFAULT 0,
  [username] TEXT COLLATE NOCASE,
  [utime] TEXT COLLATE NOCASE,
  [valuetext] TEXT COLLATE NOCASE
);
CREATE TABLE [userlogproduct] (
  [action] TEXT COLLATE NOCASE,
  [batchno] TEXT COLLATE NOCASE,
  [discount] DOUBLE DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [productpos] INTEGER DEFAULT 0,
  [rate] DOUBLE DEFAULT 0,
  [userlognumber] INTEGER DEFAULT 0
);
CREATE TABLE [vehiclemaster] (
  [vehiclename] TEXT COLLATE NOCASE,
  [vehicleno] INTEGER DEFAULT 0
);
CREATE TABLE [vehiclepartydetails] (
  [pcode] INTEGER DEFAULT 0,
  [vehicleno] INTEGER DEFAULT 0
);
CREATE TABLE [voucher] (
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE
);
CREATE TABLE [voucherdetail] (
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [mno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [weborder] (
  [custordid] TEXT COLLATE NOCASE,
  [fordate] DATETIME,
  [orderinno] TEXT COLLATE NOCASE,
  [ordershift] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [webordercounter] INTEGER DEFAULT 0
);
CREATE TABLE [webordercount] (
  [sname] TEXT COLLATE NOCASE,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [weborderdetail] (
  [custordid] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [qty] DOUBLE DEFAULT 0
);
CREATE TABLE [webordersaved] (
  [custordid] TEXT COLLATE NOCASE,
  [factorycode] DOUBLE DEFAULT 0,
  [fordate] DATETIME,
  [headname] TEXT COLLATE NOCASE,
  [headtext] TEXT COLLATE NOCASE,
  [ordershift] DOUBLE DEFAULT 0,
  [partycode] DOUBLE DEFAULT 0,
  [partypos] INTEGER DEFAULT 0,
  [partyqty] DOUBLE DEFAULT 0,
  [productcode] DOUBLE DEFAULT 0,
  [rowno] INTEGER DEFAULT 0,
  [sdate] DATETIME,
  [sno] INTEGER DEFAULT 0,
  [totalqty] DOUBLE DEFAULT 0,
  [vehiclecode] DOUBLE DEFAULT 0,
  [webordercounter] INTEGER DEFAULT 0
);
CREATE TABLE [xxx] (
  [cl] TEXT COLLATE NOCASE,
  [date] DATETIME,
  [loggedindatetime] DATETIME,
  [loggedinuser] DOUBLE DEFAULT 0,
  [name] TEXT COLLATE NOCASE,
  [no] INTEGER DEFAULT 0,
  [sno] TEXT COLLATE NOCASE,
  [time] TEXT COLLATE NOCASE,
  [windowid] TEXT COLLATE NOCASE
);
