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
CREATE TABLE [billseries] (
  [billtype] TEXT COLLATE NOCASE,
  [invoicetype] INTEGER DEFAULT 0,
  [seriesname] TEXT COLLATE NOCASE
);
CREATE TABLE [challan] (
  [gross] DOUBLE DEFAULT 0,
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE,
  [lrdate] DATETIME,
  [lrno] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0,
  [sdate] DATETIME,
  [sno] INTEGER DEFAULT 0,
  [transport] TEXT COLLATE NOCASE
);
CREATE TABLE [challandetail] (
  [invno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [qtybilled] DOUBLE DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [company] (
  [address1] TEXT COLLATE NOCASE,
  [cname] TEXT COLLATE NOCASE,
  [phone1] TEXT COLLATE NOCASE,
  [prefix] TEXT COLLATE NOCASE,
  [statecode] DOUBLE DEFAULT 0,
  [yearfrom] DATETIME,
  [yearto] DATETIME
);
CREATE TABLE [credit] (
  [amount] DOUBLE DEFAULT 0,
  [creditdate] DATETIME,
  [creditno] TEXT COLLATE NOCASE,
  [gross] DOUBLE DEFAULT 0,
  [lessdiscount] DOUBLE DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [postinginaccount] TEXT COLLATE NOCASE,
  [remarks] TEXT COLLATE NOCASE
);
CREATE TABLE [creditdetail] (
  [amount] DOUBLE DEFAULT 0,
  [creditno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [status] TEXT COLLATE NOCASE
);
CREATE TABLE [cusparty] (
  [checkbox] BIT,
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
  [creditdate] DATETIME,
  [gross] DOUBLE DEFAULT 0,
  [lessdiscount] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [postinginaccount] TEXT COLLATE NOCASE
);
CREATE TABLE [discount] (
  [cash] DOUBLE DEFAULT 0,
  [companycode] INTEGER DEFAULT 0,
  [credit] DOUBLE DEFAULT 0,
  [credit2] DOUBLE DEFAULT 0,
  [credit3] DOUBLE DEFAULT 0,
  [disamt] DOUBLE DEFAULT 0,
  [fromamt] DOUBLE DEFAULT 0,
  [groupname] TEXT COLLATE NOCASE DEFAULT '',
  [lessby] DOUBLE DEFAULT 0,
  [partycode] INTEGER DEFAULT 0,
  [prodcode] INTEGER DEFAULT 0,
  [rsdis] DOUBLE DEFAULT 0,
  [statecode] INTEGER DEFAULT 0,
  [toamt] DOUBLE DEFAULT 0
);
CREATE TABLE [district] (
  [areano] INTEGER DEFAULT 0,
  [districtname] TEXT COLLATE NOCASE,
  [districtno] INTEGER DEFAULT 0
);
CREATE TABLE [emi] (
  [calculationon] TEXT COLLATE NOCASE,
  [createdate] DATETIME,
  [emiaccount] INTEGER DEFAULT 0,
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
  [procfeejrl] TEXT COLLATE NOCASE,
  [procfeemno] TEXT COLLATE NOCASE,
  [procfreeac] DOUBLE DEFAULT 0,
  [rateofinterest] DOUBLE DEFAULT 0,
  [remarks] TEXT COLLATE NOCASE,
  [totalemiamount] DOUBLE DEFAULT 0
);
CREATE TABLE [emidetail] (
  [emiamount] DOUBLE DEFAULT 0,
  [emimonth] DATETIME,
  [emino] INTEGER DEFAULT 0,
  [interestamount] DOUBLE DEFAULT 0,
  [jrlno] TEXT COLLATE NOCASE,
  [monthno] INTEGER DEFAULT 0,
  [ostprincipal] DOUBLE DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [principal] DOUBLE DEFAULT 0,
  [principalemiamount] DOUBLE DEFAULT 0,
  [repayment] DOUBLE DEFAULT 0
);
CREATE TABLE [factorymaster] (
  [factoryname] TEXT COLLATE NOCASE,
  [factoryno] INTEGER DEFAULT 0,
  [sname] TEXT COLLATE NOCASE,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [factoryproductdetails] (
  [factoryno] INTEGER DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [factoryvehicledetail] (
  [factoryno] INTEGER DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [vehiclename] TEXT COLLATE NOCASE,
  [vehicleno] INTEGER DEFAULT 0
);
CREATE TABLE [footerdetail] (
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [mdate] DATETIME,
  [pcode] INTEGER DEFAULT 0
);
CREATE TABLE [groupaccount] (
  [groupaccno] INTEGER DEFAULT 0,
  [groupname] TEXT COLLATE NOCASE
);
CREATE TABLE [internalpara] (
  [fieldname1] TEXT COLLATE NOCASE,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [invmaxno] (
  [itype] TEXT COLLATE NOCASE,
  [maxinvdate] DATETIME,
  [sale] DOUBLE DEFAULT 0,
  [seriesn] TEXT COLLATE NOCASE,
  [sno] TEXT COLLATE NOCASE
);
CREATE TABLE [journal] (
  [cleardate] DATETIME,
  [csno] INTEGER DEFAULT 0,
  [emi] DOUBLE DEFAULT 0,
  [emidetail] DOUBLE DEFAULT 0,
  [emino] INTEGER DEFAULT 0,
  [jrlno] TEXT COLLATE NOCASE,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [mop] TEXT COLLATE NOCASE,
  [narration] TEXT COLLATE NOCASE,
  [noofitem] INTEGER DEFAULT 0,
  [procfeejrl] DOUBLE DEFAULT 0
);
CREATE TABLE [journaldetail] (
  [acctype] TEXT COLLATE NOCASE,
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [emi] DOUBLE DEFAULT 0,
  [emidetail] DOUBLE DEFAULT 0,
  [emino] INTEGER DEFAULT 0,
  [jrlno] TEXT COLLATE NOCASE,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [mno2] INTEGER DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [procfeejrl] DOUBLE DEFAULT 0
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
  [items] DOUBLE DEFAULT 0,
  [noofitems] INTEGER DEFAULT 0,
  [of] DOUBLE DEFAULT 0,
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
  [jrlno] DOUBLE DEFAULT 0,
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
  [loanamount] DOUBLE DEFAULT 0,
  [loanid] INTEGER DEFAULT 0,
  [principalamount] DOUBLE DEFAULT 0,
  [remarks] TEXT COLLATE NOCASE,
  [srno] INTEGER DEFAULT 0
);
CREATE TABLE [mailsmssetting] (
  [smsformname] TEXT COLLATE NOCASE,
  [smsmessagetext] TEXT COLLATE NOCASE,
  [smsoption] TEXT COLLATE NOCASE,
  [smssentoption] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [message] (
  [moneyremarks] TEXT COLLATE NOCASE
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
  [emi] DOUBLE DEFAULT 0,
  [emino] INTEGER DEFAULT 0,
  [fromwhere] TEXT COLLATE NOCASE,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [mop] TEXT COLLATE NOCASE,
  [narration] TEXT COLLATE NOCASE,
  [noofitem] INTEGER DEFAULT 0,
  [numberd] DOUBLE DEFAULT 0,
  [procfeemno] TEXT COLLATE NOCASE,
  [salespersonno] DOUBLE DEFAULT 0
);
CREATE TABLE [moneydetail] (
  [acctype] TEXT COLLATE NOCASE,
  [cramount] DOUBLE DEFAULT 0,
  [dramount] DOUBLE DEFAULT 0,
  [emi] DOUBLE DEFAULT 0,
  [emino] INTEGER DEFAULT 0,
  [mdate] DATETIME,
  [mno] TEXT COLLATE NOCASE,
  [padjustment] DOUBLE DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [procfeemno] TEXT COLLATE NOCASE
);
CREATE TABLE [openingbalance] (
  [cramount] DOUBLE DEFAULT 0,
  [date] DATETIME,
  [dramount] DOUBLE DEFAULT 0,
  [narration] TEXT COLLATE NOCASE,
  [no1] DOUBLE DEFAULT 0,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [type] TEXT COLLATE NOCASE
);
CREATE TABLE [operator] (
  [password] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [username] TEXT COLLATE NOCASE
);
CREATE TABLE [operatorrightsdetail] (
  [sno] INTEGER DEFAULT 0,
  [username] TEXT COLLATE NOCASE
);
CREATE TABLE [orderin] (
  [apporderno] TEXT COLLATE NOCASE,
  [calculationon] TEXT COLLATE NOCASE,
  [date] DATETIME,
  [dd] DOUBLE DEFAULT 0,
  [footer] TEXT COLLATE NOCASE,
  [gross] DOUBLE DEFAULT 0,
  [mm] DOUBLE DEFAULT 0,
  [narration] TEXT COLLATE NOCASE,
  [noofitem] INTEGER DEFAULT 0,
  [ordershift] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [prodwisetax] DOUBLE DEFAULT 0,
  [roundedoff] DOUBLE DEFAULT 0,
  [salespersonno] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [total] DOUBLE DEFAULT 0,
  [webordercounter] INTEGER DEFAULT 0,
  [webtosale] TEXT COLLATE NOCASE,
  [yyyy] DOUBLE DEFAULT 0
);
CREATE TABLE [orderindetail] (
  [amount] DOUBLE DEFAULT 0,
  [apporderno] TEXT COLLATE NOCASE,
  [autoinc] DOUBLE DEFAULT 0,
  [batchno] TEXT COLLATE NOCASE,
  [dd] DOUBLE DEFAULT 0,
  [discount1] DOUBLE DEFAULT 0,
  [discount1amt] DOUBLE DEFAULT 0,
  [discount2] DOUBLE DEFAULT 0,
  [discount2amt] DOUBLE DEFAULT 0,
  [discount3] DOUBLE DEFAULT 0,
  [discount3amt] DOUBLE DEFAULT 0,
  [discount4] DOUBLE DEFAULT 0,
  [discount4amt] DOUBLE DEFAULT 0,
  [discountper] DOUBLE DEFAULT 0,
  [factoryno] INTEGER DEFAULT 0,
  [godownname] TEXT COLLATE NOCASE,
  [mm] DOUBLE DEFAULT 0,
  [mrp] DOUBLE DEFAULT 0,
  [netamount] DOUBLE DEFAULT 0,
  [netrate] DOUBLE DEFAULT 0,
  [orderin] DOUBLE DEFAULT 0,
  [orderindetail] DOUBLE DEFAULT 0,
  [packing] TEXT COLLATE NOCASE,
  [pcode] INTEGER DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [productpos] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [rate] DOUBLE DEFAULT 0,
  [releaseqty] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [tax] DOUBLE DEFAULT 0,
  [taxper] TEXT COLLATE NOCASE,
  [vehicleno] INTEGER DEFAULT 0,
  [yyyy] DOUBLE DEFAULT 0
);
CREATE TABLE [pack] (
  [convert] DOUBLE DEFAULT 0,
  [entrytype] BIT,
  [gross] DOUBLE DEFAULT 0,
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE,
  [invtime] TEXT COLLATE NOCASE,
  [lrdate] DATETIME,
  [lrno] TEXT COLLATE NOCASE,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [remarks] TEXT COLLATE NOCASE,
  [transport] TEXT COLLATE NOCASE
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
  [autoschemesalefrom] DOUBLE DEFAULT 0,
  [decimalupto] DOUBLE DEFAULT 0,
  [defaultcashcredit] BIT,
  [multidiscount] DOUBLE DEFAULT 0,
  [nearexpirydays] DOUBLE DEFAULT 0,
  [negativebilling] BIT,
  [salereportword] TEXT COLLATE NOCASE,
  [toutreportword] TEXT COLLATE NOCASE
);
CREATE TABLE [parameter2] (
  [fieldname1] TEXT COLLATE NOCASE,
  [fieldvalue1] TEXT COLLATE NOCASE,
  [filedusedname] TEXT COLLATE NOCASE,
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
  [loanallotment] DOUBLE DEFAULT 0,
  [loanclosed] INTEGER DEFAULT 0,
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
  [status] TEXT COLLATE NOCASE,
  [supplier] BIT,
  [transport] TEXT COLLATE NOCASE,
  [validupto1] TEXT COLLATE NOCASE,
  [validupto2] TEXT COLLATE NOCASE
);
CREATE TABLE [partydetailrate] (
  [pcode] INTEGER DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [product] INTEGER DEFAULT 0,
  [rate] DOUBLE DEFAULT 0
);
CREATE TABLE [penalty] (
  [jrlno] DOUBLE DEFAULT 0,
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
  [purchaserate] DOUBLE DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [quantityfree] DOUBLE DEFAULT 0
);
CREATE TABLE [product] (
  [company] INTEGER DEFAULT 0,
  [groupname] TEXT COLLATE NOCASE,
  [gstprodcategory] TEXT COLLATE NOCASE,
  [instrate] DOUBLE DEFAULT 0,
  [mrp] DOUBLE DEFAULT 0,
  [noofcase] DOUBLE DEFAULT 0,
  [pack1] INTEGER DEFAULT 0,
  [pack2] INTEGER DEFAULT 0,
  [pname] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [productprintname] TEXT COLLATE NOCASE,
  [saleableno] DOUBLE DEFAULT 0,
  [salerate] DOUBLE DEFAULT 0,
  [saletax] TEXT COLLATE NOCASE,
  [traderate] DOUBLE DEFAULT 0
);
CREATE TABLE [purchase] (
  [company] DOUBLE DEFAULT 0,
  [csno] INTEGER DEFAULT 0,
  [exciseamt] DOUBLE DEFAULT 0,
  [gross] DOUBLE DEFAULT 0,
  [invamt] DOUBLE DEFAULT 0,
  [kotamt] DOUBLE DEFAULT 0,
  [otheradj] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [proddis] DOUBLE DEFAULT 0,
  [sdate] DATETIME,
  [seriesname] TEXT COLLATE NOCASE,
  [sno] INTEGER DEFAULT 0,
  [total] DOUBLE DEFAULT 0,
  [yearfrom] DATETIME,
  [yearto] DATETIME
);
CREATE TABLE [purchasedetail] (
  [invno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [qtybilled] DOUBLE DEFAULT 0,
  [qtyfree] DOUBLE DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [quotation] (
  [convertedinvno] TEXT COLLATE NOCASE,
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
  [status] TEXT COLLATE NOCASE
);
CREATE TABLE [sale] (
  [address1] TEXT COLLATE NOCASE,
  [address2] TEXT COLLATE NOCASE,
  [billingon] TEXT COLLATE NOCASE,
  [bstno] TEXT COLLATE NOCASE,
  [company] DOUBLE DEFAULT 0,
  [csno] INTEGER DEFAULT 0,
  [gross] DOUBLE DEFAULT 0,
  [gstintype] TEXT COLLATE NOCASE,
  [invdate] DATETIME,
  [invmode] TEXT COLLATE NOCASE,
  [invno] TEXT COLLATE NOCASE,
  [invoicetype] TEXT COLLATE NOCASE,
  [invtime] TEXT COLLATE NOCASE,
  [invtype] TEXT COLLATE NOCASE,
  [noitem] INTEGER DEFAULT 0,
  [orderno] TEXT COLLATE NOCASE,
  [ordershift] DOUBLE DEFAULT 0,
  [paid] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [phone1] TEXT COLLATE NOCASE,
  [prodwisediscount] DOUBLE DEFAULT 0,
  [prodwisetax] DOUBLE DEFAULT 0,
  [remarks] TEXT COLLATE NOCASE,
  [roundedoff] DOUBLE DEFAULT 0,
  [salespersonno] DOUBLE DEFAULT 0,
  [seriesname] TEXT COLLATE NOCASE,
  [statecode] DOUBLE DEFAULT 0,
  [total] DOUBLE DEFAULT 0,
  [yearfrom] DATETIME,
  [yearto] DATETIME
);
CREATE TABLE [saledetail] (
  [amount] DOUBLE DEFAULT 0,
  [batchno] TEXT COLLATE NOCASE,
  [discount] DOUBLE DEFAULT 0,
  [discount1] DOUBLE DEFAULT 0,
  [discount1amt] DOUBLE DEFAULT 0,
  [discount2] DOUBLE DEFAULT 0,
  [discount2amt] DOUBLE DEFAULT 0,
  [discount3] DOUBLE DEFAULT 0,
  [discount3amt] DOUBLE DEFAULT 0,
  [discount4] DOUBLE DEFAULT 0,
  [discount4amt] DOUBLE DEFAULT 0,
  [discountper] DOUBLE DEFAULT 0,
  [discountrs] DOUBLE DEFAULT 0,
  [excise] DOUBLE DEFAULT 0,
  [freequantity] DOUBLE DEFAULT 0,
  [godownname] TEXT COLLATE NOCASE,
  [invno] TEXT COLLATE NOCASE,
  [mrp] DOUBLE DEFAULT 0,
  [netamount] DOUBLE DEFAULT 0,
  [netrate] DOUBLE DEFAULT 0,
  [orderno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [productpos] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [rate] DOUBLE DEFAULT 0,
  [rscalamt] DOUBLE DEFAULT 0,
  [rscalamtdis] DOUBLE DEFAULT 0,
  [scheme] TEXT COLLATE NOCASE,
  [tax] DOUBLE DEFAULT 0,
  [taxper] TEXT COLLATE NOCASE,
  [type] TEXT COLLATE NOCASE
);
CREATE TABLE [salesreturndetail] (
  [amount] DOUBLE DEFAULT 0,
  [creditno] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [status] TEXT COLLATE NOCASE
);
CREATE TABLE [scheme] (
  [pcode] INTEGER DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [pnoon] DOUBLE DEFAULT 0,
  [scheme1] DOUBLE DEFAULT 0,
  [to] DOUBLE DEFAULT 0
);
CREATE TABLE [state] (
  [stateno] INTEGER DEFAULT 0
);
CREATE TABLE [statemaster] (
  [statecode] DOUBLE DEFAULT 0,
  [statename] TEXT COLLATE NOCASE
);
CREATE TABLE [stock] (
  [batchno] TEXT COLLATE NOCASE,
  [dd] DOUBLE DEFAULT 0,
  [entdate] DATETIME,
  [expdate] DATETIME,
  [fquantity] DOUBLE DEFAULT 0,
  [mm] DOUBLE DEFAULT 0,
  [mrp] DOUBLE DEFAULT 0,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0,
  [salerate] DOUBLE DEFAULT 0,
  [scheme] TEXT COLLATE NOCASE,
  [stock] DOUBLE DEFAULT 0,
  [yyyy] DOUBLE DEFAULT 0
);
CREATE TABLE [stockgodown] (
  [batchno] TEXT COLLATE NOCASE,
  [godownname] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [quantity] DOUBLE DEFAULT 0
);
CREATE TABLE [taxplan] (
  [account] INTEGER DEFAULT 0,
  [afterbefore] DOUBLE DEFAULT 0,
  [calculateon] DOUBLE DEFAULT 0,
  [gsttype] TEXT COLLATE NOCASE,
  [inclusiveinmrp] DOUBLE DEFAULT 0,
  [inclusiveinsalerate] DOUBLE DEFAULT 0,
  [lessperonamt] DOUBLE DEFAULT 0,
  [orderby] DOUBLE DEFAULT 0,
  [percent] DOUBLE DEFAULT 0,
  [schemewisetaxplan] DOUBLE DEFAULT 0,
  [taxinqty] DOUBLE DEFAULT 0,
  [taxname] TEXT COLLATE NOCASE,
  [taxonfree] BIT,
  [taxonrate] DOUBLE DEFAULT 0,
  [taxplan] DOUBLE DEFAULT 0,
  [taxplanname] TEXT COLLATE NOCASE,
  [taxplanno] INTEGER DEFAULT 0,
  [taxsur] DOUBLE DEFAULT 0
);
CREATE TABLE [temp1] (
  [ddate1] DATETIME,
  [ddate2] DATETIME,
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
  [gross] DOUBLE DEFAULT 0,
  [invamt] DOUBLE DEFAULT 0,
  [invno] TEXT COLLATE NOCASE,
  [kotamt] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [postinginaccount] TEXT COLLATE NOCASE,
  [proddis] DOUBLE DEFAULT 0,
  [sdate] DATETIME,
  [sno] INTEGER DEFAULT 0,
  [total] DOUBLE DEFAULT 0
);
CREATE TABLE [transferout] (
  [gross] DOUBLE DEFAULT 0,
  [invdate] DATETIME,
  [invno] TEXT COLLATE NOCASE,
  [invtime] TEXT COLLATE NOCASE,
  [paid] INTEGER DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [postinginaccount] TEXT COLLATE NOCASE,
  [prodwisediscount] DOUBLE DEFAULT 0,
  [remarks] TEXT COLLATE NOCASE,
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
  [sno] INTEGER DEFAULT 0,
  [vehiclename] TEXT COLLATE NOCASE,
  [vehicleno] INTEGER DEFAULT 0
);
CREATE TABLE [vehiclepartydetails] (
  [pcode] INTEGER DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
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
  [dd] DOUBLE DEFAULT 0,
  [fordate] DATETIME,
  [mm] DOUBLE DEFAULT 0,
  [orderinno] TEXT COLLATE NOCASE,
  [ordershift] DOUBLE DEFAULT 0,
  [pcode] INTEGER DEFAULT 0,
  [sno] INTEGER DEFAULT 0,
  [webordercounter] INTEGER DEFAULT 0,
  [yyyy] DOUBLE DEFAULT 0
);
CREATE TABLE [webordercount] (
  [sname] TEXT COLLATE NOCASE,
  [sno] INTEGER DEFAULT 0
);
CREATE TABLE [weborderdetail] (
  [custordid] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [qty] DOUBLE DEFAULT 0,
  [salerate] DOUBLE DEFAULT 0
);
CREATE TABLE [webordersaved] (
  [custordid] TEXT COLLATE NOCASE,
  [dd] DOUBLE DEFAULT 0,
  [factorycode] DOUBLE DEFAULT 0,
  [fordate] DATETIME,
  [headname] TEXT COLLATE NOCASE,
  [headtext] TEXT COLLATE NOCASE,
  [mm] DOUBLE DEFAULT 0,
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
  [webordercounter] INTEGER DEFAULT 0,
  [yyyy] DOUBLE DEFAULT 0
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
