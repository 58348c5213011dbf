Option Strict Off

Imports System.ServiceModel
