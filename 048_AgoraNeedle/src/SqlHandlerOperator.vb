' Comparison operators: equality, inequality, and four orderings, strict or inclusive.
Option Strict On
Option Explicit On

Public Enum SqlHandlerOperator
  [Equals] ' equals
  NotEquals ' not equals
  GreaterThan
  GreaterThanEqualTo
  LessThan
  LessThanEqualTo
End Enum
