using System;
using System.Linq;
using System.ComponentModel;
using System.Xml.Linq;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Linq.Expressions;
using BarcodePrinter.Enums;
using BarcodePrinter.Models;
using BarcodePrinter.Interfaces;

namespace BarcodePrinter.Helpers
{
    public class Utilities
    {
        private static string _purchasePriceCodePath = AppDomain.CurrentDomain.BaseDirectory + "Purchase Price Code.xml";

        /// <summary>
        /// Text Box Input Handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <returns></returns>
        public static bool NumberTextBoxHandler(object sender, KeyPressEventArgs e)
        {
            // Checks Key Char
            if (Char.IsControl(e.KeyChar) || Char.IsDigit(e.KeyChar))
                return false;

            // Checks Decimal Char
            if ((e.KeyChar == '.') && ((sender as TextBox).Text.IndexOf('.') == -1))
                return false;
            
            // Returning true tells the caller to mark the key handled, so any character other than
            // a digit, a control key or the first decimal point is blocked.
            return true;
        }

        /// <summary>
        /// Convert string to Font
        /// </summary>
        /// <param name="font"></param>
        /// <returns></returns>
        public static Font StringToFont(string font)
        {
            // Split Font to Array
            string[] fontArray = font.Split(':');
            
            // Throw exception when array is not 3 values
            if (fontArray.Length != 3)
                throw new ArgumentException("Not a valid font string", "font");

            // Return Converted Font
            return new Font(fontArray[0], Single.Parse(fontArray[1]), (FontStyle)Int32.Parse(fontArray[2]));
        }

        /// <summary>
        /// Convert Font to string
        /// </summary>
        /// <param name="font"></param>
        /// <returns></returns>
        public static string FontToString(Font font)
        {
            // Produces the same family:size:style layout that StringToFont splits, with the style
            // stored as its integer flags, e.g. "Arial:9.75:1" for bold.
            return font.FontFamily.Name + ":" + font.Size + ":" + (int)font.Style;
        }

        /// <summary>
        /// Getter for Property Name as string
        /// </summary>
        /// <param name="expression"></param>
        /// <returns></returns>
        private static string GetMemberName(Expression expression)
        {
            if (expression.NodeType == ExpressionType.MemberAccess)
            {
                var memberExpression = (MemberExpression)expression;
                // The result of this recursive call is not used; only the last member name is
                // returned, so a.b.c gives "c". A static member has no instance expression.
                var supername = memberExpression.Expression == null ? null : GetMemberName(memberExpression.Expression);
                return memberExpression.Member.Name;
            }

            if (expression.NodeType == ExpressionType.Call)
            {
                var callExpression = (MethodCallExpression)expression;
                return callExpression.Method.Name;
            }

            if (expression.NodeType == ExpressionType.Convert)
            {
                var unaryExpression = (UnaryExpression)expression;
                return GetMemberName(unaryExpression.Operand);
            }

            // A bare constant or parameter has no member name, so it yields an empty string
            // instead of throwing.
            if (expression.NodeType == ExpressionType.Constant || expression.NodeType == ExpressionType.Parameter)
            {
                return string.Empty;
            }

            throw new ArgumentException("The expression is not a member access or method call expression");
        }

        /// <summary>
        /// Gets a member name from a lambda such as () =&gt; obj.Prop, returning "Prop".
        /// </summary>
        public static string Name<T>(Expression<Func<T>> expression)
        {
            return GetMemberName(expression.Body);
        }

        public static void BindObjectToControl(Control targetControl, object sourceObject)
        {
            // Filter NotBindable Properties
            var properties = sourceObject.GetType().GetProperties()
                .Where(p => p.GetCustomAttributes(typeof(NotBindableAttribute), true).Count() == 0).ToArray();

            foreach (PropertyInfo property in properties)
            {
                // Each public property is bound to the control property of the same name, so the
                // control must expose every property that is not NotBindable, or Add throws.
                targetControl.DataBindings.Add(property.Name.ToString(), sourceObject, property.Name.ToString(), true, DataSourceUpdateMode.OnPropertyChanged);
            }
            if (sourceObject is INotifyPropertyChanged source)
                ReadBindingsOnChange(source, targetControl);
        }

        /// <summary>
        /// Re-reads the controls' bindings to a source when it reports a change. Mono's bindings do
        /// not listen to INotifyPropertyChanged themselves.
        /// </summary>
        public static void ReadBindingsOnChange(INotifyPropertyChanged source, params Control[] controls)
        {
            source.PropertyChanged += (s, e) =>
            {
                foreach (Control control in controls)
                    foreach (Binding binding in control.DataBindings)
                        if (binding.DataSource == source && binding.BindingMemberInfo.BindingField == e.PropertyName)
                            binding.ReadValue();
            };
        }

        public static string ConvertPrice(string price)
        {
            var priceIteration = price;

            try
            {
                // The settings file is read again on every call; a missing file or element makes
                // the catch return the input unchanged.
                XElement PPCodeXML = XDocument.Load(_purchasePriceCodePath).Element("Setting");

                string tempPPCode = "";

                foreach (var p in price.ToCharArray())
                {
                    if (p == ',')
                        tempPPCode += PPCodeXML.Element("Vcomma").Value;
                    else
                        tempPPCode += PPCodeXML.Element("V" + p.ToString()).Value == "" ? "" : PPCodeXML.Element("V" + p.ToString()).Value;
                }

                price = tempPPCode;

                return price;
            }
            catch
            {
                // Any failure returns the original price text, not a partial code.
                return priceIteration;
            }
        }
    }
}
