-- The shop database tables and columns the program reads (database mode).
CREATE TABLE `branch` (
  `wid` INT PRIMARY KEY,
  `prefixnumber` INT NOT NULL DEFAULT 0,
  `code` VARCHAR(20) NOT NULL,
  `name` VARCHAR(100) NOT NULL,
  `show` TINYINT NOT NULL DEFAULT 1,
  `isremote` TINYINT NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `department` (
  `wid` INT PRIMARY KEY,
  `code` VARCHAR(20) NOT NULL,
  `name` VARCHAR(100) NOT NULL
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `category` (
  `wid` INT PRIMARY KEY,
  `code` VARCHAR(20) NOT NULL
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `supplier` (
  `wid` INT PRIMARY KEY,
  `suppliercode` VARCHAR(20) NOT NULL
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `product` (
  `wid` BIGINT PRIMARY KEY,
  `barcode` VARCHAR(30) NOT NULL,
  `clientbarcode` VARCHAR(30) NOT NULL DEFAULT '',
  `packbarcode` VARCHAR(30) NOT NULL DEFAULT '',
  `bigqty` DECIMAL(12,2) NOT NULL DEFAULT 1,
  `stockno` VARCHAR(30) NOT NULL DEFAULT '',
  `product` VARCHAR(150) NOT NULL,
  `description` VARCHAR(255) NOT NULL DEFAULT '',
  `chinesename` VARCHAR(150) NOT NULL DEFAULT '',
  `departmentid` INT,
  `categoryid` INT,
  `supplierid` INT,
  `show` TINYINT NOT NULL DEFAULT 1,
  `status` TINYINT NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `branchprice` (
  `productid` BIGINT NOT NULL,
  `branchid` INT NOT NULL,
  `purchaseprice` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `sellingprice` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `wholesaleprice` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `packagepurchaseprice` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `packagesellingprice` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `packagewholesaleprice` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `packageqty` DECIMAL(12,2) NOT NULL DEFAULT 0,
  `ispackage` TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (`productid`, `branchid`)
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `promoqty` (
  `wid` INT AUTO_INCREMENT PRIMARY KEY,
  `productid` BIGINT NOT NULL,
  `forbranchid` INT NOT NULL,
  `qty` DECIMAL(12,2) NOT NULL,
  `price` DECIMAL(12,2) NOT NULL,
  `show` TINYINT NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `purchasehead` (
  `wid` INT PRIMARY KEY,
  `invoiceno` VARCHAR(30) NOT NULL,
  `orderdate` DATETIME NOT NULL,
  `show` TINYINT NOT NULL DEFAULT 1,
  `status` TINYINT NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `purchasedetail` (
  `wid` INT AUTO_INCREMENT PRIMARY KEY,
  `headid` INT NOT NULL,
  `productid` BIGINT NOT NULL,
  `quantity` DECIMAL(12,2) NOT NULL,
  `bigquantity` DECIMAL(12,2) NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `purchasereceivehead` (
  `wid` INT PRIMARY KEY,
  `branchid` INT NOT NULL,
  `supplierid` INT,
  `drno` VARCHAR(30) NOT NULL,
  `receivedate` DATE NOT NULL,
  `datecreated` DATETIME NOT NULL,
  `show` TINYINT NOT NULL DEFAULT 1,
  `status` TINYINT NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `purchasereceivedetail` (
  `wid` INT AUTO_INCREMENT PRIMARY KEY,
  `headid` INT NOT NULL,
  `productid` BIGINT NOT NULL,
  `quantity` DECIMAL(12,2) NOT NULL,
  `bigquantity` DECIMAL(12,2) NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `stockdeliveryhead` (
  `wid` INT PRIMARY KEY,
  `invoiceno` VARCHAR(30) NOT NULL,
  `datecreated` DATETIME NOT NULL,
  `show` TINYINT NOT NULL DEFAULT 1,
  `status` TINYINT NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE `stockdeliverydetail` (
  `wid` INT AUTO_INCREMENT PRIMARY KEY,
  `headid` INT NOT NULL,
  `productid` BIGINT NOT NULL,
  `quantity` DECIMAL(12,2) NOT NULL,
  `bigquantity` DECIMAL(12,2) NOT NULL DEFAULT 1
) DEFAULT CHARSET = utf8mb4;
