-- Tax database (PmsTax*.accdb beside the main file): one <invoice type>_TaxAc table per invoice
-- type (mdlTaxDetails). The four key columns come first; then a DOUBLE column per tax party and
-- amount kind, named from the party as mdlTaxDetails.pmsSetTaxDetails builds them (for pcode 12,
-- "G.S.T 5": 12_SALE_AMT_G@S@T5, 12_NET_SALE_G@S@T5, 12_ON_AMT_G@S@T5, 12_ON_AMT_FR_G@S@T5,
-- 12_G@S@T5, 12_G@S@T5_FR); a company adds those for its own tax parties.
CREATE TABLE [Sale_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Tout_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Pack_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Pur_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Tin_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Chal_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Orderin_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Companyorder_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Replacein_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Replaceout_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Credit_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Debit_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [Quotation_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [SaleReturn_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [PurReturn_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [ToutReturn_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
CREATE TABLE [TinReturn_TaxAc] (
  [InvNo] TEXT COLLATE NOCASE,
  [pno1] INTEGER DEFAULT 0,
  [BatchNo] TEXT COLLATE NOCASE,
  [ProdPos] INTEGER DEFAULT 0
);
