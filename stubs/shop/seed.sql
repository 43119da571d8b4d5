-- The stand-in shop's data (database mode): three branches, this database belonging to branch 10, products
-- with branch prices, a promotion, a package, and purchase orders, receipts and stock deliveries of this month.
INSERT INTO `branch` VALUES
  (10, 1, 'MAIN', 'Main Store', 1, 0),
  (11, 2, 'NORTH', 'North Branch', 1, 1),
  (12, 3, 'SOUTH', 'South Branch', 1, 1),
  (13, 4, 'OLD', 'Closed Branch', 0, 1);

INSERT INTO `department` VALUES (1, '12', 'Beverages'), (2, '7', 'Snacks'), (3, '123456', 'Household');
INSERT INTO `category` VALUES (1, '301'), (2, '45'), (3, '98765');
INSERT INTO `supplier` VALUES (1, '1017'), (2, '88'), (3, '204512');

INSERT INTO `product` VALUES
  (1001, '480001234567', '4800012345670', '480001234599', 12, 'ST-1001', 'Fresh Milk 1L', 'Full cream milk', '鲜牛奶', 1, 1, 1, 1, 1),
  (1002, '480001234568', '4800012345687', '', 1, 'ST-1002', 'Orange Juice 500ml', 'Pure orange juice', '橙汁', 1, 1, 2, 1, 1),
  (1003, '480001234569', '', '', 1, 'ST-1003', 'Potato Chips 60g', 'Salted chips', '薯片', 2, 2, 2, 1, 1),
  (1004, '480001234570', '', '', 1, 'ST-1004', 'Dish Soap 250ml', 'Lemon dish soap', '洗洁精', 3, 3, 3, 1, 1),
  (1005, '480001234571', '', '', 1, 'ST-1005', 'Chocolate Bar', 'Milk chocolate', '巧克力', 2, 2, 1, 1, 1),
  (1006, '480001234572', '', '', 1, 'ST-1006', 'Discontinued Soda', 'No longer sold', '汽水', 1, 1, 1, 0, 1);

INSERT INTO `branchprice` VALUES
  (1001, 10, 58.50, 75.00, 70.00, 690.00, 880.00, 820.00, 12, 1),
  (1001, 11, 58.50, 79.00, 72.00, 690.00, 920.00, 850.00, 12, 1),
  (1002, 10, 32.00, 45.50, 42.00, 0, 0, 0, 0, 0),
  (1002, 11, 32.00, 47.00, 43.00, 0, 0, 0, 0, 0),
  (1003, 10, 18.25, 25.00, 23.00, 0, 0, 0, 0, 0),
  (1003, 11, 18.25, 26.50, 24.00, 0, 0, 0, 0, 0),
  (1004, 10, 41.00, 59.75, 55.00, 0, 0, 0, 0, 0),
  (1005, 10, 8900.00, 12345.67, 11000.00, 0, 0, 0, 0, 0);

INSERT INTO `promoqty` (`productid`, `forbranchid`, `qty`, `price`, `show`) VALUES
  (1003, 10, 3, 22.00, 1),
  (1003, 10, 6, 21.00, 1);

INSERT INTO `purchasehead` VALUES
  (501, '20260001', NOW() - INTERVAL 3 DAY, 1, 1),
  (502, '20260002', NOW() - INTERVAL 2 MONTH, 1, 1);
INSERT INTO `purchasedetail` (`headid`, `productid`, `quantity`, `bigquantity`) VALUES
  (501, 1002, 2, 1), (501, 1003, 1, 3), (502, 1004, 5, 1);

INSERT INTO `purchasereceivehead` VALUES
  (601, 10, 3, 'DR-7001', CURDATE() - INTERVAL 5 DAY, NOW() - INTERVAL 5 DAY, 1, 1);
INSERT INTO `purchasereceivedetail` (`headid`, `productid`, `quantity`, `bigquantity`) VALUES
  (601, 1001, 2, 1), (601, 1004, 4, 1);

INSERT INTO `stockdeliveryhead` VALUES
  (701, '30260001', NOW() - INTERVAL 1 DAY, 1, 1);
INSERT INTO `stockdeliverydetail` (`headid`, `productid`, `quantity`, `bigquantity`) VALUES
  (701, 1005, 3, 1), (701, 1002, 1, 2);
