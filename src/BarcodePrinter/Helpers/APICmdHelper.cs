/*
 * Holds the server endpoint paths as format strings whose {n} placeholders are filled with
 * String.Format before use. The search strings share one query form: field=value pairs with an
 * optr operator, with several pairs joined by ";" and cond=or. The paging suffixes are the only
 * strings that start with "?" or "&". They are appended to a path, or handed to GetLinksPerPage,
 * which turns a Pagination into one link per page.
 */
using System;
using BarcodePrinter.Models;
using System.Collections.Generic;

namespace BarcodePrinter.Helpers
{
    public static class APICmdHelper
    {
        public static String per_page_without_pagination = "?per_page={0}";
        public static String per_page_page_only          = "?per_page={0}&page={1}";
        public static String per_page_page               = "&per_page={0}&page={1}";

        public static String product = "products/{0}";
        public static String product_list = "products";
        public static String product_search_selected = "products-set";
        public static String product_list_per_page = "products?per_page={0}";
        /// <summary>
        /// Matches products whose updated_at is at or after {0}, and asks for deleted records too
        /// through withTrashed=true.
        /// </summary>
        public static String product_update_at = "products?search=updated_at={0}|optr=>=&withTrashed=true";
        /// <summary>
        /// Takes the same search text five times, {0} to {4}, and matches it with "like" against
        /// barcode, stock number, name, description and Chinese name, joined by "or".
        /// </summary>
        public static String product_search_all = "products?search=barcodes.code={0}|cond=or|optr=like;stock_no={1}|cond=or|optr=like;name={2}|cond=or|optr=like;description={3}|cond=or|optr=like;chinese_name={4}|cond=or|optr=like";
        public static String product_search_name = "products?search=name={0}|optr=like";
        public static String product_search_desc = "products?search=description={0}|optr=like";
        public static String product_search_chinesename = "products?search=chinese_name={0}|optr=like";
        public static String product_search_stockno = "products?search=stock_no={0}|optr=like";
        public static String product_search_barcodes = "products?search=barcodes.code={0}|optr=like";
        public static String supplier = "suppliers/{0}";
        public static String category = "categories/{0}";
        /// <summary>
        /// {0} is a whole query fragment, not a single value, and {1} sets the limit.
        /// </summary>
        public static String barcode_printer = "barcode-printer/products?{0}&limit={1}";
        public static String branch_list = "branches";
        public static String branch = "branches/{0}";
        public static String branch_list_all = "branches?search=updated_at={0}|optr=>=&per_page={1}&page={2}";
        public static String purchase_inbound = "purchase-inbounds/sheet-number/{0}";
        public static String purchase_order = "purchase-orders/sheet-number/{0}";
        public static String stock_delivery_inbounds = "stock-delivery-inbounds/sheet-number/{0}";
        public static String stock_delivery_outbounds = "stock-delivery-outbounds/sheet-number/{0}";

        /// <summary>
        /// The url must take {0} as items per page and {1} as the page number. Items per page is
        /// always 10. For example, total_pages 3 with per_page_page_only gives
        /// "?per_page=10&amp;page=1" through "?per_page=10&amp;page=3". Zero pages give an empty
        /// list. A null page, or any exception such as a format error, gives null.
        /// </summary>
        public static List<String> GetLinksPerPage(Pagination page, String url)
        {
            try
            {
                if (page == null) return null;
                List<String> result = new List<String>();
                int itemsPerPage = 10;

                int pageNumber = 1;
                String _url = "";
                for(var x = 0; x < page.total_pages; x++)
                {
                    _url = String.Format(url, itemsPerPage, pageNumber);
                    result.Add(_url);
                    pageNumber = pageNumber + 1;
                }

                return result;

            }
            catch(Exception)
            {
            }
            return null;
        }

    }
}
