using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;

namespace MilaLia.Core.Extensions
{
    public static partial class Types
    {
        /// <summary>How many base types lie above the type: 0 for object (and interfaces), 1 for a direct subclass of object, ...</summary>
        public static int InheritanceDepth(this Type type)
        {
            var depth = 0;
            for (var t = type.BaseType; t != null; t = t.BaseType) depth++;
            return depth;
        }

        /// <summary>The concrete classes of the assembly that implement or derive from the given type.</summary>
        public static IEnumerable<Type> GetImplementors(this Assembly assembly, Type implemented)
        {
            return assembly.GetTypes()
                .Where(t => t.IsClass && !t.IsAbstract && !t.ContainsGenericParameters && implemented.IsAssignableFrom(t))
                .ToList();
        }

        /// <summary>The member name an expression such as x => x.Name reads ("Name").</summary>
        public static string GetExpressionName<T, TProperty>(this Expression<Func<T, TProperty>> expression)
        {
            var body = expression.Body;
            if (body is UnaryExpression unary && (unary.NodeType == ExpressionType.Convert || unary.NodeType == ExpressionType.ConvertChecked))
                body = unary.Operand;
            if (body is MemberExpression member) return member.Member.Name;
            if (body is MethodCallExpression call) return call.Method.Name;
            throw new ArgumentException("The expression reads no member: " + expression, nameof(expression));
        }
    }
}
