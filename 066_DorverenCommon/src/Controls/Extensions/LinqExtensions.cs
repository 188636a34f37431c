/*
 * Extends WCF RIA Services EntityQuery objects by parsing strings with System.Linq.Dynamic into
 * typed lambda expressions and appending them as Where or ordering clauses. Each method assigns
 * the composed query to its parameter and returns it, so callers must use the returned value.
 * AddFilterExpression filters by a list of strings and AddWhere by a single string.
 * AddSortExpression turns a SortDescriptionCollection into one OrderBy call followed by ThenBy
 * calls, and picks the lambda's result type by testing the property's CLR type name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Linq.Dynamic;
using System.Linq.Expressions;
using System.Reflection;
using System.ServiceModel.DomainServices.Client;

namespace Dorveren.Common.Controls.Extensions
{
    //This class is to provide extension methods that will modify the query expression.
    public static class LinqExtensions
    {
        /// <summary>
        /// Each condition string becomes its own Where clause, so the conditions combine with AND;
        /// e.g. ["Age &gt; 30", "Active == true"] keeps only entities that match both.
        /// </summary>
        public static EntityQuery<TEntity> AddFilterExpression<TEntity>(this EntityQuery<TEntity> query, List<string> filterConditions)
           where TEntity : Entity
        {
            // A null or empty list returns the query unchanged.
            if (filterConditions == null || filterConditions.Count == 0)
                return query;

            foreach ( var condition in filterConditions)
            {

                // ParseLambda resolves identifiers against TEntity's members; a string that
                // doesn't parse to a Boolean expression throws, and the exception propagates out
                // of this method.
                Expression<Func<TEntity, Boolean>> whereObject = DynamicExpression.ParseLambda<TEntity, Boolean>(condition);
                query = query.Where(whereObject);
            }

           
            return query;
        }
        /// <summary>
        /// Applies the descriptors in collection order: the first becomes OrderBy or
        /// OrderByDescending and each later one becomes ThenBy or ThenByDescending, so the first
        /// descriptor is the primary key. With no descriptors, defaultSortExpression alone orders
        /// the query ascending.
        /// </summary>
        public static EntityQuery<TEntity> AddSortExpression<TEntity, T>(this EntityQuery<TEntity> query, SortDescriptionCollection sortDescriptors,
        Expression<Func<TEntity, T>> defaultSortExpression)
        where TEntity : Entity
        {
            if (sortDescriptors == null || sortDescriptors.Count == 0)
            {
                // sort by a default expression if specified
                Expression<Func<TEntity, T>> specificSortExpression = defaultSortExpression;
                query = query.OrderBy(specificSortExpression);
            }
            else
            {
                // sort according to all SortDescription objects
                bool firstSort = true;
                // firstSort turns false after the first descriptor in every branch, which is what
                // switches each later descriptor to ThenBy.
                foreach (var sortDescription in sortDescriptors)
                {
                    // GetProperty matches only public properties by exact, case-sensitive name;
                    // when none matches it returns null, and reading PropertyType then throws
                    // NullReferenceException.
                    PropertyInfo sortProperty = typeof(TEntity).GetProperty(sortDescription.PropertyName);
                    Type sortPropertyType = sortProperty.PropertyType;
                    // The branch is chosen by substring tests on the lowercased type name;
                    // System.Boolean and System.Nullable`1[System.Boolean] both contain "boolean",
                    // so both are ordered through a bool? lambda.
                    if (sortPropertyType.ToString().ToLower().Contains("boolean"))
                    {
                        Expression<Func<TEntity, bool?>> whereObject = DynamicExpression.ParseLambda<TEntity, bool?>(sortDescription.PropertyName);
                        if (sortDescription.Direction == ListSortDirection.Ascending)
                        {
                            query = firstSort ? query.OrderBy<TEntity, bool?>(whereObject) : query.ThenBy<TEntity, bool?>(whereObject);
                        }
                        if (sortDescription.Direction == ListSortDirection.Descending)
                        {
                            query = firstSort ? query.OrderByDescending<TEntity, bool?>(whereObject) : query.ThenByDescending<TEntity, bool?>(whereObject);
                        }
                        firstSort = false;
                    }
                    else if (sortPropertyType.ToString().ToLower().Contains("int") && !sortPropertyType.ToString().ToLower().Contains("int64") && !sortPropertyType.ToString().ToLower().Contains("uint32"))
                    {
                        // Names that contain "int" but neither "int64" nor "uint32" reach this
                        // branch; "system.int32" lands here, while System.Int64 and System.UInt32
                        // fall through to the object branch.
                        Expression<Func<TEntity, int?>> whereObject = DynamicExpression.ParseLambda<TEntity, int?>(sortDescription.PropertyName);
                        if (sortDescription.Direction == ListSortDirection.Ascending)
                        {
                            query = firstSort ? query.OrderBy<TEntity, int?>(whereObject) : query.ThenBy<TEntity, int?>(whereObject);
                        }
                        if (sortDescription.Direction == ListSortDirection.Descending)
                        {
                            query = firstSort ? query.OrderByDescending<TEntity, int?>(whereObject) : query.ThenByDescending<TEntity, int?>(whereObject);
                        }
                        firstSort = false;
                    }
                    else if (sortPropertyType.ToString().ToLower().Contains("datetime"))
                    {
                        // DateTime and nullable DateTime properties are ordered through a
                        // DateTime? lambda.
                        Expression<Func<TEntity, DateTime?>> whereObject = DynamicExpression.ParseLambda<TEntity, DateTime?>(sortDescription.PropertyName);
                        if (sortDescription.Direction == ListSortDirection.Ascending)
                        {
                            query = firstSort ? query.OrderBy<TEntity, DateTime?>(whereObject) : query.ThenBy<TEntity, DateTime?>(whereObject);
                        }
                        if (sortDescription.Direction == ListSortDirection.Descending)
                        {
                            query = firstSort ? query.OrderByDescending<TEntity, DateTime?>(whereObject) : query.ThenByDescending<TEntity, DateTime?>(whereObject);
                        }
                        firstSort = false;
                    }
                    else
                    {
                        // Every other type, such as String, Decimal or Int64, is ordered through a
                        // lambda typed as object.
                        Expression<Func<TEntity, object>> whereObject = DynamicExpression.ParseLambda<TEntity, object>(sortDescription.PropertyName);
                        if (sortDescription.Direction == ListSortDirection.Ascending)
                        {
                            query = firstSort ? query.OrderBy<TEntity, object>(whereObject) : query.ThenBy<TEntity, object>(whereObject);
                        }
                        if (sortDescription.Direction == ListSortDirection.Descending)
                        {
                            query = firstSort ? query.OrderByDescending<TEntity, object>(whereObject) : query.ThenByDescending<TEntity, object>(whereObject);
                        }
                        firstSort = false;

                    }

                }
            }
            return query;
        }
        /// <summary>
        /// Parses one Dynamic LINQ string into a Boolean predicate and appends it as a Where
        /// clause; unlike AddFilterExpression, it does no null or empty check before parsing.
        /// </summary>
        public static EntityQuery<TEntity> AddWhere<TEntity>(this EntityQuery<TEntity> query, string expression)
          where TEntity : Entity
        {
            Expression<Func<TEntity, bool>> whereObject = DynamicExpression.ParseLambda<TEntity, bool>(expression);
            query = query.Where(whereObject);
            return query;
        }
    }
}
