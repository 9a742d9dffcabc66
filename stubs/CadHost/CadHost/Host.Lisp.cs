// The CAD program's command line also takes Lisp calls: a line `(NAME arg ...)` calls the plug-in
// function registered under NAME with its arguments (whole numbers as 16-bit integers, other numbers
// as reals, "quoted" text as strings).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace CadHost
{
    public static partial class Host
    {
        private static readonly Dictionary<string, MethodInfo> lispFunctions = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);

        private static void RegisterLispFunctions(MethodInfo method)
        {
            foreach (LispFunctionAttribute function in method.GetCustomAttributes(typeof(LispFunctionAttribute), false))
                lispFunctions[function.GlobalName] = method;
        }

        /// <summary>Calls the function a `(NAME args)` line names; its result, if any, is echoed.</summary>
        private static void EvaluateLisp(string line)
        {
            // Only a flat call is read: unlike the CAD program's Lisp, which evaluates its
            // arguments, a symbol or an inner list reaches the function as text, not as its value.
            MatchCollection tokens = Regex.Matches(line.Trim().TrimStart('(').TrimEnd(')'), "\"[^\"]*\"|[^\\s\"]+");
            if (tokens.Count == 0)
                return;
            MethodInfo method;
            if (!lispFunctions.TryGetValue(tokens[0].Value, out method))
            {
                output.WriteLine("; error: no function definition: " + tokens[0].Value.ToUpperInvariant());
                return;
            }
            ResultBuffer args = new ResultBuffer();
            for (int i = 1; i < tokens.Count; i++)
            {
                string token = tokens[i].Value;
                short whole;
                double real;
                if (token.StartsWith("\""))
                    args.Add(new TypedValue((int)LispDataType.Text, token.Trim('"')));
                else if (short.TryParse(token, NumberStyles.Integer, CultureInfo.InvariantCulture, out whole))
                    args.Add(new TypedValue((int)LispDataType.Int16, whole));
                else if (double.TryParse(token, NumberStyles.Float, CultureInfo.InvariantCulture, out real))
                    args.Add(new TypedValue((int)LispDataType.Double, real));
                else
                    args.Add(new TypedValue((int)LispDataType.Text, token));
            }
            object target = null;
            if (!method.IsStatic && !commandObjects.TryGetValue(method.DeclaringType, out target))
                commandObjects[method.DeclaringType] = target = Activator.CreateInstance(method.DeclaringType, true);
            Report(() =>
            {
                object result = method.Invoke(target, new object[] { args });
                output.WriteLine(result == null ? "nil" : result.ToString());
            });
        }
    }
}
