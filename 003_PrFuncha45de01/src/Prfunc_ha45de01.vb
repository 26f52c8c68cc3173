Option Explicit On 
Option Strict On
